''' <summary>
''' Watches addresses in the recorded log lines and notifies the registered sinks when a rule fires.
''' SubmitLogLine runs on the communications thread with the log store's lock held, so the sinks are
''' called there too.
''' </summary>
Public Class AutoMarker

    Public Enum AutoMarkRuleType
        RuleChanges
    End Enum

    Private Class AutoMarkRule
        Public RuleType As AutoMarkRuleType
        Public HoldOff As Integer
        Public Threshold As Integer
        Public LastValue As Integer = -1
        Public LastMarkTime As Integer
        Public Marked As Boolean = False
    End Class

    Private Rules As New Dictionary(Of Integer, AutoMarkRule)
    Private Sinks As New List(Of AutoMarkSink.CallbackAutoMarkEvent)
    Private RuleLock As New Object

    'SetAutoMarkRule: Watch Address; a rule already set on the address is replaced.
    Public Sub SetAutoMarkRule(ByVal Address As Integer, ByVal RuleType As AutoMarkRuleType, ByVal HoldOff As Integer, ByVal Threshold As Integer)
        SyncLock RuleLock
            Rules(Address) = New AutoMarkRule With {.RuleType = RuleType, .HoldOff = HoldOff, .Threshold = Threshold}
        End SyncLock
    End Sub

    Public Sub AddAutoMarkNotifications(ByVal Callback As AutoMarkSink.CallbackAutoMarkEvent)
        SyncLock RuleLock
            If Not Sinks.Contains(Callback) Then Sinks.Add(Callback)
        End SyncLock
    End Sub

    Public Sub RemoveAutoMarkNotifications(ByVal Callback As AutoMarkSink.CallbackAutoMarkEvent)
        SyncLock RuleLock
            Sinks.Remove(Callback)
        End SyncLock
    End Sub

    'SubmitLogLine: Check each rule against the line; a rule whose address is not in the line is left as it is.
    Public Sub SubmitLogLine(ByVal Line As LogLine)
        Dim Fire As Boolean = False
        Dim Callbacks As AutoMarkSink.CallbackAutoMarkEvent()
        SyncLock RuleLock
            For Index As Integer = 0 To Line.GetLineLength - 1
                Dim Entry As LogLine.LogEntry = Line.GetLogEntryIndex(Index)
                Dim Rule As AutoMarkRule = Nothing
                If Entry.EntryValid AndAlso Rules.TryGetValue(Entry.EntryAddress, Rule) Then
                    Dim Now As Integer = Line.GetLineTimeStamp
                    If Rule.LastValue >= 0 AndAlso Math.Abs(Entry.EntryData - Rule.LastValue) > Rule.Threshold _
                        AndAlso (Not Rule.Marked OrElse Now - Rule.LastMarkTime >= Rule.HoldOff) Then
                        Rule.Marked = True
                        Rule.LastMarkTime = Now
                        Fire = True
                    End If
                    Rule.LastValue = Entry.EntryData
                End If
            Next
            Callbacks = Sinks.ToArray
        End SyncLock
        If Fire Then
            For Each Callback In Callbacks
                Callback.Invoke()
            Next
        End If
    End Sub

End Class

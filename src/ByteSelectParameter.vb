''' <summary>
''' Describes a one-byte parameter whose value is picked from a list of named options instead of
''' being scaled. The base is built as a single-byte value with factors of 1 and format F0. Options
''' keep the order in which they were added, and lookups go either by list position or by byte
''' value.
''' </summary>
<System.Serializable()> _
Public Class ByteSelectParameter
    Inherits Parameter

    Private PossibleValues As List(Of ByteSelections)

    Public Sub New(ByVal nstart As Integer, ByVal ndescrip As String)
        MyBase.New(nstart, ndescrip, ECUDataType.ECUSingle, 1, 1, "F0", Nothing)
        PossibleValues = New List(Of ByteSelections)
    End Sub

    ''' <summary>
    ''' Duplicate descriptions or values are not rejected.
    ''' </summary>
    Public Sub AddByteSelection(ByRef Description As String, ByVal Value As Integer)
        Dim ByteSel As ByteSelections
        ByteSel = New ByteSelections(Description, Value)
        PossibleValues.Add(ByteSel)
    End Sub

    Public Function GetNumberPossibleValues() As Integer
        Return PossibleValues.Count
    End Function

    ''' <summary>
    ''' Fills both ByRef outputs and returns True only for an index from 0 to Count - 1; otherwise
    ''' the outputs keep the caller's values.
    ''' </summary>
    Public Function GetByteSelectionOption(ByVal SelIndex As Integer, ByRef RetString As String, ByRef RetVal As Integer) As Boolean
        Dim bRes As Boolean
        bRes = False
        If (SelIndex >= 0) And (SelIndex < PossibleValues.Count) Then
            RetString = PossibleValues.ElementAt(SelIndex).SelectDescription
            RetVal = PossibleValues.ElementAt(SelIndex).SelectValue
            bRes = True
        End If

        Return bRes
    End Function

    Public Function GetByteSelectionString(ByVal SelIndex As Integer) As String
        Dim strReturn As String
        strReturn = ""
        If (SelIndex >= 0) And (SelIndex < PossibleValues.Count) Then
            strReturn = PossibleValues.ElementAt(SelIndex).SelectDescription
        End If
        Return strReturn
    End Function

    ''' <summary>
    ''' Scans the whole list, so with duplicate values the last match wins: values 0, 1, 1 searched
    ''' for 1 give index 2, and -1 means no match.
    ''' </summary>
    Public Function GetIndexByByteValue(ByVal ByteValue As Integer) As Integer
        Dim iBytedINdex As Integer
        Dim i As Integer
        iBytedINdex = -1
        For i = 0 To (PossibleValues.Count - 1)
            If (PossibleValues.ElementAt(i).SelectValue = ByteValue) Then
                iBytedINdex = i
            End If
        Next
        Return iBytedINdex
    End Function

    <System.Serializable()> _
    Public Class ByteSelections
        Public SelectDescription As String
        Public SelectValue As Integer
        Public Sub New(ByVal Desc As String, ByVal Val As Integer)
            SelectDescription = Desc
            SelectValue = Val
        End Sub
    End Class
End Class

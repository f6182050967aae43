''' <summary>
''' Describes a one-byte error parameter in which each of bits 0 to 7 can carry an error code and
''' description, plus whether the byte reports live or historic errors. The base is built as a
''' single-byte value with factors of 1 and format F0.
''' </summary>
<System.Serializable()> _
Public Class SSMErrorParameter
    Inherits Parameter

    Public Enum SSMErrorPersistence
        ErrorBitLive = 0
        ErrorBitHistoric = 1
    End Enum

    Private ParamErrorPers As SSMErrorPersistence
    ''' <summary>
    ''' Sized 0 to 8, but only indices 0 to 7 are used here; a bit counts as defined once its flag
    ''' is True.
    ''' </summary>
    Private bBitFieldsValid(0 To 8) As Boolean
    Private BitFieldDescriptions(0 To 8) As String
    Private BitFieldErrorNumber(0 To 8) As Integer

    Public Sub New(ByVal nstart As Integer, ByVal ndescrip As String, ByVal nform As String, Optional ByVal InputErrPersistence As SSMErrorPersistence = SSMErrorPersistence.ErrorBitLive)
        MyBase.New(nstart, ndescrip, ECUDataType.ECUSingle, 1, 1, "F0", Nothing)
        ParamErrorPers = InputErrPersistence
        For BitIn = 0 To 7
            bBitFieldsValid(BitIn) = False
            BitFieldErrorNumber(BitIn) = 0
        Next
    End Sub

    ''' <summary>
    ''' Bits outside 0 to 7 are ignored, and adding a bit again overwrites its entry.
    ''' </summary>
    Public Sub AddErrorField(ByVal BitNumber As Integer, ByVal ErrorCodeNumber As Integer, ByVal ErrorDescription As String)
        If (BitNumber >= 0) And (BitNumber <= 7) Then
            bBitFieldsValid(BitNumber) = True
            BitFieldErrorNumber(BitNumber) = ErrorCodeNumber
            BitFieldDescriptions(BitNumber) = ErrorDescription
        End If
    End Sub

    Public Function GetPersistence() As SSMErrorPersistence
        Return ParamErrorPers
    End Function

    ''' <summary>
    ''' For an unregistered or out-of-range bit, returns False and leaves both outputs unchanged.
    ''' </summary>
    Public Function GetErrorDescription(ByVal BitNumber As Integer, ByRef ReturnCode As Integer, ByRef ReturnDescription As String) As Boolean
        Dim bResult As Boolean
        bResult = False
        If (BitNumber >= 0) And (BitNumber <= 7) Then
            If (bBitFieldsValid(BitNumber)) Then
                bResult = True
                ReturnCode = BitFieldErrorNumber(BitNumber)
                ReturnDescription = BitFieldDescriptions(BitNumber)
            End If
        End If
        Return bResult
    End Function

End Class

''' <summary>
''' Validates a user password and packs it into bytes at five bits per character. GetPasswordBytes
''' works only after SetUserPassword has accepted text that passes CheckPasswordValid. Each
''' character maps through one of three lookup tables to a code from 0 to 31, and the codes are laid
''' end to end, lowest bits first, cycling through the password until the bytes are full.
''' </summary>
Public Class PasswordConversion
    Dim UserPassword As String
    Dim bPasswordSet As Boolean = False

    Public Function SetUserPassword(ByVal InputPassword As String) As Boolean
        SetUserPassword = False
        If CheckPasswordValid(InputPassword) = True Then
            UserPassword = InputPassword
            bPasswordSet = True
            SetUserPassword = True
        End If
    End Function

    Public Function CheckPasswordValid(ByVal InputPassword As String) As Boolean
        CheckPasswordValid = True
        ' Accepts 6 to 32 characters, each from '!' through '~'; later characters are still
        ' scanned after a failure, but the result stays False.
        If InputPassword.Length < 6 Or InputPassword.Length > 32 Then
            CheckPasswordValid = False
            Exit Function
        End If

        For iCh = 0 To InputPassword.Length - 1
            If InputPassword.Chars(iCh) < "!"c Or InputPassword.Chars(iCh) > "~"c Then
                CheckPasswordValid = False
            End If
        Next
    End Function

    Private Function GetCharacterCode(ByVal InputCharacter As Char, ByVal LookupIndex As Integer) As Integer

        Dim LookupString As String

        ' The table is chosen by the running position, so one character can encode differently at
        ' each position.
        Select Case LookupIndex Mod 3
            Case 0
                LookupString = "Q`""I<k=6F%KSZwtP4Mx9X}-~!?ip^jhl+H/z3R\(G[]e2|0m#*uOvJ$5n)Y{a" & Chr(127) & "UNg>dWTqDf@B7,crA:bs1y_'E&;CLo8V."
            Case 1
                LookupString = "'im~z7a@Lq4?W&0<61p{-F!.cVSO$KoCe`[R)v=]s}/uN%>8Th\X^nMY5B,d3t:jE+rH" & Chr(127) & "*wbZPfg#;Ux""DA9(l|JG2IQ_ky"
            Case Else
                LookupString = "\6<0pd}hcs7v'*R.qw?uZFj>eD=5,gX1xt&3UaoHm|(@bz9KBOkTlE~Q" & Chr(127) & "/Yy^r_f:n2IS$N-G+J[""LP;]8{i)`C4VA!W%#M"
        End Select

        GetCharacterCode = LookupString.IndexOf(InputCharacter)
        ' An unlisted character falls back to its position; Mod 32 keeps each code to five bits.
        If GetCharacterCode = -1 Then
            GetCharacterCode = LookupIndex
        End If
        GetCharacterCode = GetCharacterCode Mod 32
    End Function

    Public Function GetPasswordBytes(ByVal NumBytes As Integer, ByRef ByteStream() As Byte) As Boolean
        GetPasswordBytes = False
        If bPasswordSet = False Then
            Exit Function
        End If

        Dim ByteLength As Integer = NumBytes
        GetPasswordBytes = True
        ReDim Preserve ByteStream(ByteLength - 1)
        Dim Position As Integer = 0
        Dim BitMask As Integer = 0
        Dim PasswordCount As Integer = 0
        Dim PasswordCode As Integer = 0
        Dim bBreakOut As Boolean = False
        For i = 0 To ByteLength - 1
            ByteStream(i) = 0
        Next i

        While bBreakOut = False
            PasswordCode = GetCharacterCode(UserPassword.Chars(PasswordCount Mod (UserPassword.Length)), PasswordCount)
            PasswordCount = PasswordCount + 1
            PasswordCode = PasswordCode << BitMask
            ByteStream(Position) = ByteStream(Position) Or (PasswordCode And 255)
            BitMask = BitMask + 5
            ' With 3 bytes, codes land at bits 0, 5, 10, 15 and 20; the second and fourth straddle
            ' a byte boundary, and the fifth loses its top bit because nothing spills past the
            ' last byte.
            If BitMask >= 8 AndAlso Position < (ByteLength - 1) Then
                PasswordCode = PasswordCode >> 8
                ByteStream(Position + 1) = ByteStream(Position + 1) Or (PasswordCode And 255)
            End If
            If BitMask > 7 Then
                Position += 1
                If Position >= ByteLength Then bBreakOut = True
                BitMask -= 8
            End If
        End While

    End Function
End Class

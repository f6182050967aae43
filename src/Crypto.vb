' Reverses a bit-level scramble of ECU data. Decrypt expands 4, 8 or 12 bytes into bits, most
' significant bit first. It then inverts the bits that the flip key marks, moves each bit back to
' its place using the index key, and packs the bits into bytes again. Shuffle, TextToBooleanArray
' and BooleanArrayToText handle the opposite direction and text data. XorCheckSum and CheckSum
' provide two styles of byte sum, and AreArraysEqual compares byte arrays.
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Each key pair has one entry per bit (4 bytes → 32 entries). For ReverseShuffle to undo Shuffle,
''' every index key must be a permutation of 0 to n−1.
''' </summary>
Public Class Crypto

    'http://www.ssmtool.com/wiki/Crypto#Encryption_and_decryption

    ' FourByteIndexKey is for performing Operation on 4 Byte array
    Private FourByteIndexKey As Integer() = New Integer(31) {}
    'EightByteIndexKey is for performing Operation on 8 Byte array
    Private EightByteIndexKey As Integer() = New Integer(63) {}
    'TwelveByteIndexKey is for performing Operation on 12 Byte array
    Private TwelveByteIndexKey As Integer() = New Integer(95) {}

    ' FourByteFlipKey is for performing flipping on 4 Byte array
    Private FourByteFlipKey As Boolean() = New Boolean(31) {}
    ' EightByteFlipKey is for performing flipping on 8 Byte array
    Private EightByteFlipKey As Boolean() = New Boolean(63) {}
    ' TwelveByteFlipKey is for performing flipping on 12 Byte array
    Private TwelveByteFlipKey As Boolean() = New Boolean(95) {}

#Region "Private Functions"

    ''' <summary>
    ''' Output bit j takes input bit key(j). For example, key {2,0,1} applied to {a,b,c} gives
    ''' {c,a,b}. The array is returned as Object.
    ''' </summary>
    Private Function Shuffle(ByVal UnshuffledBoolean As Boolean(), ByVal key As Integer()) As Object

        Dim ob As Integer = 0
        Dim ShuffledBoolean(UnshuffledBoolean.Length - 1) As Boolean
        For j = 0 To UnshuffledBoolean.Length - 1 Step 1

            ob = key(j)
            ShuffledBoolean(j) = UnshuffledBoolean(ob)

        Next

        Return ShuffledBoolean

    End Function

    ''' <summary>
    ''' This inverts Shuffle: bit j is written to position key(j). Applied to {c,a,b} with key
    ''' {2,0,1}, it restores {a,b,c}. Positions that no key entry names stay False, and a repeated
    ''' key entry overwrites an earlier write.
    ''' </summary>
    Private Function ReverseShuffle(ByVal ShuffledBinary As Boolean(), ByVal key As Integer()) As Object

        Dim ob As Integer = 0
        Dim UnshuffledBoolean(ShuffledBinary.Length - 1) As Boolean
        For j = 0 To ShuffledBinary.Length - 1 Step 1

            ob = key(j)
            UnshuffledBoolean(ob) = ShuffledBinary(j)

        Next

        Return UnshuffledBoolean

    End Function

    ''' <summary>
    ''' Bit j is inverted where FlipKey(j) is True. Applying the same key twice restores the input.
    ''' FlipKey must have at least as many entries as there are bits.
    ''' </summary>
    Private Function Flip(ByVal ShuffledBoolean As Boolean(), ByVal FlipKey As Boolean()) As Object

        Dim flippedBool(ShuffledBoolean.Length - 1) As Boolean
        For j = 0 To ShuffledBoolean.Length - 1 Step 1

            If FlipKey(j) = True Then
                flippedBool(j) = Not (ShuffledBoolean(j))
            Else
                flippedBool(j) = ShuffledBoolean(j)
            End If

        Next

        Return flippedBool

    End Function

    ''' <summary>
    ''' Each byte becomes 8 bits, most significant first. For example, 5 → "00000101" →
    ''' F,F,F,F,F,T,F,T.
    ''' </summary>
    Private Function ByteToBooleanArray(ByVal InputBytes As Byte()) As Object
        Dim BinaryStr As String
        Dim BinaryStrsum As String = ""
        For Each b As Byte In InputBytes

            BinaryStr = Convert.ToString(b, 2).PadLeft(8, "0"c)
            BinaryStrsum = BinaryStrsum & BinaryStr

        Next

        Dim BooleanArray(BinaryStrsum.Length - 1) As Boolean
        Dim i As Integer = 0

        For Each BinC As Char In BinaryStrsum
            If BinC = "1" Then
                BooleanArray(i) = True
            Else
                BooleanArray(i) = False
            End If
            i = i + 1
        Next

        Return BooleanArray

    End Function

    ''' <summary>
    ''' Each character's code is written as 8 binary digits, so 'A' (65) becomes 01000001.
    ''' </summary>
    Private Function TextToBooleanArray(ByVal InputString As String) As Object

        Dim TextInt As Integer
        Dim TextBinary As String
        Dim TextBinarysum As String = ""

        For Each TextC As Char In InputString
            TextInt = Convert.ToInt32(TextC)
            TextBinary = Convert.ToString(TextInt, 2).PadLeft(8, "0"c)

            TextBinarysum = TextBinarysum & TextBinary

        Next

        Dim BooleanArray(TextBinarysum.Length - 1) As Boolean
        Dim i As Integer = 0

        For Each BinC As Char In TextBinarysum
            If BinC = "1" Then
                BooleanArray(i) = True
            Else
                BooleanArray(i) = False
            End If

            i = i + 1
        Next

        Return BooleanArray

    End Function

    ''' <summary>
    ''' This is the inverse of TextToBooleanArray. Each 8 bits become one byte, which is decoded as
    ''' ASCII, so bytes above 127 come out as '?'.
    ''' </summary>
    Private Function BooleanArrayToText(ByVal BooleanArray As Boolean()) As Object

        Dim binarysum As New StringBuilder
        Dim i As Integer = 0

        For Each b As Boolean In BooleanArray

            If b = True Then
                binarysum.Append("1")
            Else
                binarysum.Append("0")
            End If
            i = i + 1
        Next

        Dim binary As String = Regex.Replace(binarysum.ToString(), "[^01]", "")
        ' "/" performs floating-point division here; 32 bits give 4.0, so the array's upper bound
        ' is 3 and it holds four bytes.
        Dim ByteArray(((binary.Length / 8) - 1)) As Byte
        For i1 As Integer = 0 To ByteArray.Length - 1
            ByteArray(i1) = Convert.ToByte(binary.Substring(i1 * 8, 8), 2)
        Next

        Return Encoding.ASCII.GetString(ByteArray)

    End Function

    ''' <summary>
    ''' This is the inverse of ByteToBooleanArray. It reads each group of 8 bits, most significant
    ''' first, back into one byte.
    ''' </summary>
    Private Function BooleanToByteArray(ByVal BooleanArray As Boolean()) As Object

        Dim binarysum As New StringBuilder
        Dim i As Integer = 0

        For Each b As Boolean In BooleanArray

            If b = True Then
                binarysum.Append("1")
            Else
                binarysum.Append("0")
            End If
            i = i + 1
        Next

        Dim binary As String = Regex.Replace(binarysum.ToString(), "[^01]", "")

        Dim ByteArray(((binary.Length / 8) - 1)) As Byte
        For i1 As Integer = 0 To ByteArray.Length - 1
            ByteArray(i1) = Convert.ToByte(binary.Substring(i1 * 8, 8), 2)
        Next

        Return ByteArray

    End Function
#End Region

#Region "Public Functions"

    ' Group of functions for decrypting engine error codes

    Public Function Decrypt(ByVal FlippedShuffledByteArray As Byte(), ByVal NoOfBytes As Integer) As Object

        ' The steps run in the reverse order of Shuffle followed by Flip. The flip key describes
        ' the shuffled layout, so the bits must be un-flipped before they are un-shuffled.
        Dim key As Integer()
        Dim FlipKey As Boolean()
        Dim UnshuffledByteArray As Byte()
        Dim UnflippedBoolean As Boolean()
        Dim UnshuffledBoolean As Boolean()

        ' The byte count selects a key pair whose length is 8 × NoOfBytes. The input array must
        ' therefore supply at least that many bits.
        If NoOfBytes = 4 Then
            key = FourByteIndexKey
            FlipKey = FourByteFlipKey
        ElseIf NoOfBytes = 8 Then
            key = EightByteIndexKey
            FlipKey = EightByteFlipKey
        ElseIf NoOfBytes = 12 Then
            key = TwelveByteIndexKey
            FlipKey = TwelveByteFlipKey
        Else
            ' Any count other than 4, 8 or 12 returns Nothing rather than raising an error.
            Return Nothing
        End If


        ' Despite the variable's name, these bits are still flipped at this point.
        UnflippedBoolean = ByteToBooleanArray(FlippedShuffledByteArray)

        UnshuffledBoolean = Flip(UnflippedBoolean, FlipKey)

        Dim Unshuffledbin As Boolean() = ReverseShuffle(UnshuffledBoolean, key)

        ' The result has the same length as the input: 4, 8 or 12 bytes.
        UnshuffledByteArray = BooleanToByteArray(Unshuffledbin)

        Return UnshuffledByteArray

    End Function

    ' Used to check the integrity of a few bytes
    Public Function XorCheckSum(ByVal ByteArray As Byte(), ByVal UpperBound As Integer) As Object

        ' The first UpperBound bytes are XORed together and compared with the byte at index
        ' UpperBound. For example, {1,2,3,0} with UpperBound 3 gives 1 Xor 2 Xor 3 = 0, which
        ' matches, so the result is True.
        Dim xor_sum As Byte = 0

        For j = 0 To UpperBound - 1 Step 1
            xor_sum = xor_sum Xor ByteArray(j)
        Next

        If xor_sum = ByteArray(UpperBound) Then
            Return True
        End If

        Return False

    End Function

    ' Used to check the integrity of a lot of bytes
    Public Function CheckSum(ByRef ByteArray As Byte(), ByVal UpperBound As Integer) As Object

        ' Unlike XorCheckSum, this sum includes index UpperBound. For example, {200,100} with
        ' UpperBound 1 gives 300 Mod 256 = 44. The array is passed ByRef but is never changed.
        Dim checksumValue As Integer = 0

        For i = 0 To UpperBound Step 1
            checksumValue = checksumValue + ByteArray(i)
        Next

        ' The result is always between 0 and 255. It is returned for the caller to compare, and no
        ' comparison is made here.
        Return checksumValue Mod 256

    End Function

    Public Function AreArraysEqual(ByRef one As Byte(), ByRef two As Byte()) As Boolean

        Dim a As Integer
        ' Arrays of different lengths are unequal without any element being checked.
        If one.Length <> two.Length Then
            Return False
        End If
        For a = 0 To one.Length - 1
            ' GetValue returns the elements boxed, so the comparison is made on those values, and
            ' the method returns False at the first mismatch.
            If one.GetValue(a) <> two.GetValue(a) Then
                Return False
            End If
        Next
        Return True

    End Function

#End Region

End Class

Imports License.Common
Imports System.Globalization
Imports System.Text

Namespace Global.ProductKeys
    ''' <summary>
    ''' Converts a GUID to a 30-character key and back. The GUID's 128 bits get six marker
    ''' characters and a 16-bit hash section inserted at positions set by the constructor parameter,
    ''' and the result is written five bits per character in a 32-symbol alphabet.
    ''' </summary>
    Friend Class ProductKeyCodec
        Implements License.Common.IGuidEncoder
        ''' <summary>
        ''' Holds exactly 32 symbols, so each 5-bit value from 0 to 31 maps to one character. For
        ''' example, bits "10110" give 22, which is "3".
        ''' </summary>
        Private Shared keyAlphabet As String = "BCDFGHJKLNPQRSTVWYZMX23456789AEU"

        ''' <summary>
        ''' Holds seven 4-character blocks. The first three characters of a block are a decimal
        ''' insert position and the fourth is the character inserted there. Blocks 0 to 5 are marker
        ''' characters and block 6 gives the position of the hash section.
        ''' </summary>
        Private insertBlocks As Generic.List(Of String)

        Private keyParam As String

        Public Sub New(Param As String)
            keyParam = Param

            ' The parameter must be exactly 28 characters. The position prefixes are parsed only
            ' later, in Encode and Decode, so a non-numeric prefix fails there with a
            ' FormatException.
            If Not Param.Length = 4 * 7 Then
                Throw New ArgumentException("Param must consist of 7 blocks with 4 characters", "param")
            End If

            insertBlocks = New Generic.List(Of String)(7)

            For i = 0 To 6
                insertBlocks.Add(Param.Substring(i * 4, 4))
            Next
        End Sub

        Public Function Encode(guid As Guid) As String Implements License.Common.IGuidEncoder.Encode
            Dim hasher = New License.Common.Hasher(License.Common.EnumHashSize.FOLD16)

            ' The default GUID format is 32 hex digits with dashes. Removing the dashes and
            ' upper-casing keeps every character within what GetBinaryString accepts.
            Dim hashstring = (guid.ToString().ToUpperInvariant().Replace("-", ""))

            Dim sb As New StringBuilder()

            For Each c In hashstring
                sb.Append(GetBinaryString(c))
            Next

            ' Markers are inserted in order, so each position counts the markers inserted before
            ' it. Decode removes them in reverse order for the same reason.
            For i = 0 To insertBlocks.Count - 2
                sb.Insert(Integer.Parse(insertBlocks(i).Substring(0, 3), CultureInfo.InvariantCulture), insertBlocks(i).Substring(3, 1))
            Next

            '' build a hash of sb.
            Dim ar As System.Collections.Generic.IList(Of Byte) = hasher.ComputeHashToBytes(sb.ToString())

            '' build string from bytes
            Dim sb2 As New StringBuilder()
            For Each b As Byte In ar
                ' "D1" writes the byte in decimal without padding, so 7 becomes "7" and 200
                ' becomes "200". Each digit then becomes four bits. Decode reads this section as
                ' exactly 16 bits, that is, four digits.
                Dim str = b.ToString("D1", CultureInfo.InvariantCulture)

                For Each c In str
                    sb2.Append(GetBinaryString(c))
                Next
            Next

            sb.Insert(Integer.Parse(insertBlocks(insertBlocks.Count - 1).Substring(0, 3), CultureInfo.InvariantCulture), sb2.ToString())

            Dim d = sb.ToString()
            '' insert dashes and convert to result alphabet
            sb = New StringBuilder()

            ' The bit string's length must be a multiple of 5, or Substring throws. Thirty
            ' characters take 150 bits: 128 GUID bits, 6 markers and 16 hash bits.
            For i As Integer = 0 To d.Length - 1 Step 5
                ' Bit offsets 25, 50 and so on add a dash before every fifth key character, giving
                ' groups of five.
                If i > 0 AndAlso i Mod 25 = 0 Then
                    sb.Append("-")
                End If
                Dim block = d.Substring(i, 5)
                Dim convTo5bits = 0
                ' Only the character "1" counts as a set bit. Any other inserted character is read
                ' as 0.
                If (block.Chars(0) = "1"c) Then
                    convTo5bits += 16
                End If
                If (block.Chars(1) = "1"c) Then
                    convTo5bits += 8
                End If
                If (block.Chars(2) = "1"c) Then
                    convTo5bits += 4
                End If
                If (block.Chars(3) = "1"c) Then
                    convTo5bits += 2
                End If
                If (block.Chars(4) = "1"c) Then
                    convTo5bits += 1
                End If
                sb.Append(keyAlphabet.Chars(convTo5bits))
            Next

            Return sb.ToString()
        End Function

        Private Function GetBinaryString(c As Char) As String
            ' Accepts decimal digits and uppercase hex only. Lowercase or other input throws
            ' ArgumentOutOfRangeException.
            Select Case c
                Case "0"c
                    Return "0000"
                Case "1"c
                    Return "0001"
                Case "2"c
                    Return "0010"
                Case "3"c
                    Return "0011"
                Case "4"c
                    Return "0100"
                Case "5"c
                    Return "0101"
                Case "6"c
                    Return "0110"
                Case "7"c
                    Return "0111"
                Case "8"c
                    Return "1000"
                Case "9"c
                    Return "1001"
                Case "A"c
                    Return "1010"
                Case "B"c
                    Return "1011"
                Case "C"c
                    Return "1100"
                Case "D"c
                    Return "1101"
                Case "E"c
                    Return "1110"
                Case "F"c
                    Return "1111"
                Case Else
                    Throw New ArgumentOutOfRangeException(NameOf(c))
            End Select
        End Function

        Public Function Decode(key As String) As Guid Implements License.Common.IGuidEncoder.Decode
            Dim sb As New StringBuilder()

            '' go through all characters
            For Each c In key.ToUpperInvariant()
                ' Characters outside the alphabet, such as dashes, spaces or letters like "O", are
                ' dropped without error. Lowercase input is accepted because of the upper-casing
                ' above.
                If keyAlphabet.Contains(c.ToString()) Then
                    sb.Append(c) '' append them
                End If
            Next

            ' Thirty characters give the 150 bits that Encode produces.
            If Not sb.Length = 30 Then
                Throw New License.Common.InstallKeyException("Invalid installkey.")
            End If

            key = sb.ToString()

            ''translate to bin
            sb = New StringBuilder()

            For Each c In key
                Dim i = keyAlphabet.IndexOf(c)
                ' Writes the index as five bits, most significant first, which reverses the 5-bit
                ' packing in Encode.
                sb.Append(If((i And &H10) = &H10, 1, 0))
                sb.Append(If((i And &H8) = &H8, 1, 0))
                sb.Append(If((i And &H4) = &H4, 1, 0))
                sb.Append(If((i And &H2) = &H2, 1, 0))
                sb.Append(If((i And &H1) = &H1, 1, 0))
            Next

            ' The hash section is taken out first because it was inserted last. The marker
            ' positions refer to the string before it went in.
            Dim s = sb.ToString(Integer.Parse(insertBlocks(insertBlocks.Count - 1).Substring(0, 3), CultureInfo.InvariantCulture), 16)
            sb.Remove(Integer.Parse(insertBlocks(insertBlocks.Count - 1).Substring(0, 3), CultureInfo.InvariantCulture), 16)

            '' now we decode the first string.
            Dim hasher = New License.Common.Hasher(License.Common.EnumHashSize.FOLD16)

            Dim ar As System.Collections.Generic.IList(Of Byte) = hasher.ComputeHashToBytes(sb.ToString())
            Dim i2 = 0
            ''recode the hash...
            For Each b As Byte In ar
                Dim str = b.ToString("D1", CultureInfo.InvariantCulture)

                For Each c In str
                    ' Each 4-bit group must equal the next decimal digit of the recomputed hash. A
                    ' group from A to F can never match a decimal digit, so the key is rejected.
                    If Not GetHexDigit(s.Substring(i2 * 4, 4)) = c.ToString() Then
                        Throw New License.Common.InstallKeyException("Invalid installkey.")
                    End If
                    i2 += 1
                Next
            Next

            ' Going from block 5 down to block 0 undoes the insertions in reverse, so each stored
            ' position is valid when its character is checked and removed.
            For i As Integer = insertBlocks.Count - 2 To 0 Step -1
                s = sb.ToString(Integer.Parse(insertBlocks(i).Substring(0, 3), CultureInfo.InvariantCulture), 1)
                If s <> insertBlocks(i).Substring(3) Then
                    Throw New License.Common.InstallKeyException("Invalid installkey.")
                End If
                sb.Remove(Integer.Parse(insertBlocks(i).Substring(0, 3), CultureInfo.InvariantCulture), 1)
            Next

            Dim g = sb.ToString()
            '' translate the rest
            sb = New StringBuilder()
            ' After the markers and hash bits are removed, 128 bits remain, giving 32 hex digits.
            ' Each group holds only 0 and 1, so GetHexDigit always finds a case.
            For i As Integer = 0 To g.Length - 1 Step 4
                sb.Append(GetHexDigit(g.Substring(i, 4)))
            Next

            ''insert dashes...
            sb.Insert(8, "-")
            ' Each position counts the dashes already inserted, which produces the 8-4-4-4-12
            ' layout that the Guid constructor parses.
            sb.Insert(13, "-")
            sb.Insert(18, "-")
            sb.Insert(23, "-")

            Return New Guid(sb.ToString())
        End Function

        Private Function GetHexDigit(str As String) As String
            Select Case str
                Case "0000"
                    Return "0"
                Case "0001"
                    Return "1"
                Case "0010"
                    Return "2"
                Case "0011"
                    Return "3"
                Case "0100"
                    Return "4"
                Case "0101"
                    Return "5"
                Case "0110"
                    Return "6"
                Case "0111"
                    Return "7"
                Case "1000"
                    Return "8"
                Case "1001"
                    Return "9"
                Case "1010"
                    Return "A"
                Case "1011"
                    Return "B"
                Case "1100"
                    Return "C"
                Case "1101"
                    Return "D"
                Case "1110"
                    Return "E"
                Case "1111"
                    Return "F"
                Case Else
                    ' Reached only by a group that is not four characters of 0 and 1.
                    Throw New NotImplementedException("Unknown bit block.")
            End Select
        End Function

    End Class
End Namespace

Public Class PelbenorTextUtils


    ''regex.escape can't escape open and close square brackets because this doesn't work in char classes
    ''so instead of just defining square brackets as regex.escape(OpenDelimiter) & "[^" & OpenDelimiter & "]*?" & regex.escape(CloseDelimiter)
    ''ie "[^\[]*?\]" instead do it this way..
    Public Shared Function BuildRecursiveMatchingRegex(ByVal OpenDelimiter As String, ByVal CloseDelimiter As String, Optional ByVal StartingToken As String = "") As String
        ' Delimiters go in raw, so they must already be regex-escaped. (?x) ignores their spaces.
        ' LEVEL is pushed on each open and popped on each close, and (?(LEVEL)(?!)) fails unless
        ' they balance. With "\(" and "\)", "(a(b)c)" gives group 1 "a(b)c".
        Return _
                 "(?xs)" & OpenDelimiter & "(" & StartingToken & "((?> " + OpenDelimiter + "  (?<LEVEL>)      |    " + CloseDelimiter + " (?<-LEVEL>)      |     (?! " + OpenDelimiter + " | " + CloseDelimiter + " ) . )+                     (?(LEVEL)(?!))         ))" & CloseDelimiter
    End Function

    Public Shared Function BuildPelbenorLink(ByVal displayedTerm As String, ByVal linkedTerm As String)
        ' Only the text after the last colon is kept, so "x:y" becomes "y".
        linkedTerm = linkedTerm.split(":")(linkedTerm.Split(":").Length - 1)
        displayedTerm = displayedTerm.split(":")(displayedTerm.Split(":").Length - 1)

        If displayedTerm = "" Then
            displayedTerm = linkedTerm
        End If
        If linkedTerm = "" Then
            linkedTerm = displayedTerm
        End If

        ' The replacement is encoded along with the term, so decoding yields "&apos;", not "'".
        linkedTerm = linkedTerm.Replace("'", "&apos;")

        Dim encodedString As String
        encodedString = PelbenorTextUtils.PelbenorEncodeString(linkedTerm)

        Dim displayedHtml As String
        displayedHtml = System.Net.WebUtility.HtmlEncode(displayedTerm)

        Dim returnString As String
        returnString = "<a href='pelbenor://""" & encodedString & """/' alt='Look up " & displayedHtml & "'>" & displayedHtml & "</a>"

        Return returnString

    End Function

    Public Shared Function IsInTitleCase(ByVal term As String) As Boolean
        Dim returnValue As Boolean
        returnValue = True

        Dim words() As String
        words = term.Split(" ")
        Dim firstletter As String
        Dim letterindex As Integer
        For letterindex = 0 To words.Length - 1
            ' An empty word, from an empty term or a double space, gives an empty first letter.
            firstletter = Left(words(letterindex), 1)
            ' Non-letters are unchanged by ToUpper, so they pass.
            If Not firstletter.ToUpper.Equals(firstletter) Then
                returnValue = False
            End If
        Next

        Return returnValue


    End Function


    Public Shared Function ToTitleCase(ByVal term As String) As String
        Dim returnValue As String
        returnValue = ""

        Dim words() As String
        words = term.Split(" ")
        Dim letterindex As Integer
        For letterindex = 0 To words.Length - 1
            returnValue += Left(words(letterindex), 1).ToUpper + Mid(words(letterindex), 2) + " "
        Next

        Return returnValue.Trim

    End Function

    '' This function is for url links to data.
    '' it converts a string to its Unicode (UTF-16) bytes, and represents each byte
    '' as a decimal number followed by "@".
    '' ie the result only contains digits and the "@" delimiter.

    '' there are a couple of good things about this:
    '' 1. no need to use two levels of escapes to make a string safe for urls - this is
    ''    important in Pelbenor because a lot of strings get passed around between queries.
    '' 2. No reserved symbols - we just use numbers and the "@" as a delimiter.

    Public Shared Function PelbenorEncodeString(ByVal s As String) As String
        Return _pelbenorEncodeBytes(_stringAsUtf16Bytes(s))
    End Function

    Public Shared Function PelbenorDecodeString(ByVal sInput As String) As String
        '' split the string (convert from stringified integers to actual integers
        Dim aData() As String = sInput.Split("@")
        Dim iByte As Byte

        ' Input with no "@" is returned unchanged.
        If aData.Length = 1 Then
            ''this string was not encoded
            Return aData(0)
        End If

        Dim aBytes(aData.Length - 1) As Byte
        Dim i As Integer
        For i = 0 To aData.Length - 2
            ' The text is converted to Byte implicitly, so a non-numeric piece or one above 255
            ' throws.
            iByte = aData(i)
            aBytes(i) = iByte
        Next

        ''the last byte is never filled from the input, so it is normally zero
        Dim aAdjustedByteArray() As Byte
        ' The loop stops one short of the last slot, so this checks the slot left for the empty
        ' text after the final "@".
        If aBytes(aBytes.Length - 1) = 0 Then
            '' if our last byte is zero then we've definitely got one unwanted byte
            '' because sInput ends with a delimiter and aData consists of chars + 1
            '' (ie the final char is "")
            ReDim aAdjustedByteArray(aBytes.Length - 2)
        Else
            ReDim aAdjustedByteArray(aBytes.Length - 1)
        End If

        For i = 0 To aAdjustedByteArray.Length - 1
            aAdjustedByteArray(i) = aBytes(i)
        Next

        Dim sReturn As String
        sReturn = System.Text.Encoding.Unicode.GetString(aAdjustedByteArray)
        Return sReturn

    End Function

    Private Shared Function _pelbenorEncodeBytes(ByVal bytes() As Byte)
        Dim i As Integer
        Dim returnString As String = ""
        For i = 0 To bytes.Length - 1
            ' Every byte gets a trailing "@", so "A" encodes to "65@0@" and splitting it gives
            ' "65", "0" and "".
            returnString += bytes(i).ToString & "@"
        Next i
        Return returnString
    End Function

    Private Shared Function _stringAsUtf16Bytes(ByVal strData As String) As Byte()
        Dim byData() As Byte
        ' This gives UTF-16 little-endian bytes, two per char, so "A" becomes 65
        ' and 0.
        byData = System.Text.Encoding.Unicode.GetBytes(strData)
        Return byData
    End Function

End Class

Public Class clsPower_Encode
    Public Shared Function Strip_The_Pad(ByVal pcPassString As String) As String
        Dim pcStrHolder As String
        Dim pcTempStr As String
        Dim lnCount As Integer

        pcTempStr = ""
        pcStrHolder = ""

        ' The input is 9 characters longer than its payload. The first 9 characters come from even
        ' positions 2 to 18, each lowered by one. Later ones start at position 19, unchanged.
        ' Input under 10 characters gives "".
        For lnCount = 1 To Len(pcPassString) - 9
            ' We want to change every other ASCII value that was
            ' modified in the encoding procedure
            If lnCount <= 9 Then
                ' Change each value Left to Right if <= 9
                pcStrHolder = pcStrHolder + Chr(Asc(Mid(pcPassString, lnCount * 2, 1)) - 1)
            Else
                ' Change each value Right to Left if >= 10
                pcStrHolder = pcStrHolder & Chr(Asc(Mid(pcPassString, lnCount + 9, 1)))
            End If
        Next

        ' Reverse the string back to it's original state
        pcTempStr = StrReverse(pcStrHolder)

        ' Decode the string and return it.
        Return New_Decode_Str(pcTempStr)
    End Function

    Private Shared Function New_Decode_Str(ByVal pcPassString As String) As String
        Dim lnLndx As Integer
        Dim lcStrToReturn As String
        Dim lnCharAdjustment As Integer

        lcStrToReturn = ""

        If pcPassString = "" Then Return lcStrToReturn

        ' Check the first character to figure out what ASCII value the adjustment starts with.
        lnCharAdjustment = Asc(Left(pcPassString, 1)) - 70
        ' The first character only carries the adjustment, so it is dropped here.
        pcPassString = Mid(pcPassString, 2)

        ' Successively reduce the value of each character
        ' by the amount goverened by the user defined ASCII value
        '
        ' To this routine, add or subtract the result of the string's
        ' length + the current place in the string modulus 10, (%), and
        ' add 1.
        For lnLndx = 1 To Len(pcPassString)
            ' Mod binds tighter than +, so the subtraction is length + (index Mod 10) + 1 +
            ' adjustment. For length 12 at index 12 that is 12 + 2 + 1 + adjustment.
            lcStrToReturn = lcStrToReturn & Chr(Asc(Mid(pcPassString, lnLndx, 1)) - (Len(pcPassString) + lnLndx Mod 10 + 1 + lnCharAdjustment))
        Next

        Return lcStrToReturn

    End Function

End Class

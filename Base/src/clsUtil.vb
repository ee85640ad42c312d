' Shared helpers for a Windows Forms application: counting processes, reading environment names,
' converting values that may be DBNull or Nothing, formatting dates to fixed patterns, rounding,
' building paths and unique file names, filtering and marking strings in arrays, and reading or
' setting the default printer. Each helper stands alone, except that GetApplicationDirectoryPath
' relies on Path_FixTrailingSeparator and GetValue passes cast failures to
' clsError.FormatErrorText. BitSet and the Long overload of BitIsSet are instance members, so they
' need a clsUtil instance, while every other member is Shared. Most date helpers first turn the
' date into a current-culture string and parse it back before applying their fixed pattern.
Imports System.Globalization
Imports System.Threading


Public Class clsUtil
    Public Shared Function IsProcessRunning(ByVal sProcessName As String) As Integer
        Dim oProcess() As Process
        oProcess = Process.GetProcessesByName(sProcessName)
        ' GetProcessesByName returns an empty array when nothing matches, and UBound of an empty
        ' array is -1, so the result is the number of matching processes, 0 when none.
        Return UBound(oProcess) + 1
    End Function

    Public Shared Function GetUserName() As String
        Return System.Environment.UserName
    End Function

    Public Shared Function GetMachineName() As String
        Return System.Environment.MachineName
    End Function

    Public Shared Function GetApplicationDirectoryPath() As String
        Return Path_FixTrailingSeparator(My.Application.Info.DirectoryPath)
    End Function

    Public Shared Function BitIsSet(ByVal iNumber As Integer, ByVal iBitnum As Integer) As Boolean
        ' Bits count from 0: BitIsSet(5, 2) tests 1 << 2 = 4, and 5 And 4 = 4, so True;
        ' BitIsSet(5, 1) gives 0, so False.
        Return (iNumber And (1 << iBitnum)) <> 0
    End Function

    Public Shared Function Max(ByVal ParamArray Items() As Double) As Double
        Dim MaxVal As Double, Cnt As Integer
        ' Assume first item is the largest.
        MaxVal = Items(0)
        For Cnt = 0 To Items.Length - 1
            If Items(Cnt) > MaxVal Then
                MaxVal = Items(Cnt)
            End If
        Next
        Return MaxVal
    End Function

    Public Shared Function Min(ByVal ParamArray Items() As Double) As Double
        Dim MinVal As Double, Cnt As Integer
        ' Assume first item is the smallest.
        MinVal = Items(0)
        For Cnt = 0 To Items.Length - 1
            If Items(Cnt) < MinVal Then
                MinVal = Items(Cnt)
            End If
        Next
        Return MinVal
    End Function

    Public Shared Function BetterCInt(ByVal oExpression As Object) As Integer
        ' DBNull, Nothing and non-numeric text such as "abc" give 0; numeric values go through
        ' CInt, which rounds halves to even, so "2.5" gives 2 and "3.5" gives 4.
        If IsDBNull(oExpression) Then
            Return 0
        ElseIf Not IsNumeric(oExpression) Then
            Return 0
        Else
            Return CInt(oExpression)
        End If
    End Function

    Public Shared Function IIFStr(ByVal oExpression As Object, ByVal oTestValue As Object, ByVal oValueTrue As Object, ByVal sValueFalse As String) As Object
        ' Is compares references, so oValueTrue comes back only when both arguments are the very
        ' same object; two separately boxed equal numbers do not match.
        If oExpression Is Nothing Then
            Return String.Empty
        ElseIf oExpression Is oTestValue Then
            Return oValueTrue
        Else
            Return sValueFalse
        End If
    End Function

    Public Shared Function BetterCDbl(ByVal oExpression As Object) As Double
        ' Or evaluates both sides, so ToString is always called, and oExpression must not be
        ' Nothing; BetterCBool below has the same rule.
        If IsDBNull(oExpression) Or oExpression.ToString = String.Empty Then
            Return 0
        Else
            Return CDbl(oExpression)
        End If
    End Function

    Public Shared Function BetterCBool(ByVal oExpression As Object) As Boolean
        If IsDBNull(oExpression) Or oExpression.ToString = String.Empty Then
            Return False
        Else
            Return CBool(oExpression)
        End If
    End Function

    ''' <summary>
    ''' The dummy argument is ignored and only tells this String overload apart from the DateTime
    ''' one; the text is month-day-year with 24-hour time, and "m" leaves minutes unpadded.
    ''' </summary>
    Public Shared Function DateTimeMM_dd_yyyy(ByVal dummy As String) As String

        Dim sDate As String = DateTime.Now.ToString()
        sDate = Convert.ToDateTime(sDate).ToString("MM-dd-yyyy HH:m:ss")
        Dim caCulture As IFormatProvider = New CultureInfo("en-US", True)
        Dim dummyDateTime As DateTime = DateTime.ParseExact(sDate, "MM-dd-yyyy HH:m:ss", caCulture)
        Return sDate
    End Function

    ''' <summary>
    ''' Now.ToString() drops fractions of a second, so the value returned is the current local time
    ''' cut to whole seconds.
    ''' </summary>
    Public Shared Function DateTimeMM_dd_yyyy() As DateTime
        Dim sDate As String = DateTime.Now.ToString()
        sDate = Convert.ToDateTime(sDate).ToString("MM-dd-yyyy HH:m:ss")
        Dim caCulture As IFormatProvider = New CultureInfo("en-US", True)
        Dim dummyDateTime As DateTime = DateTime.ParseExact(sDate, "MM-dd-yyyy HH:m:ss", caCulture)
        Return dummyDateTime
    End Function

    Public Shared Function Date_yyyy_MM_dd_HH_m_ss(ByRef dDate As DateTime) As String
        Return Convert.ToDateTime(dDate.ToString).ToString("yyyy-MM-dd HH:mm:ss")
    End Function

    Public Shared Function Date_yyyy_MM_dd(ByRef dDate As DateTime) As String
        ' ToShortDateString keeps only the date part, so the time of day is gone before
        ' formatting.
        Return Convert.ToDateTime(dDate.ToShortDateString).ToString("yyyy-MM-dd")
    End Function

    Public Shared Function DateMM_dd_yyyy(ByRef dDate As DateTime) As String
        Return Convert.ToDateTime(dDate.ToString).ToString("MM-dd-yyyy")
    End Function

    Public Shared Function Date_dd_MM_yy(ByRef dDate As DateTime) As String
        Return Convert.ToDateTime(dDate.ToString).ToString("dd-MM-yy")
    End Function

    Public Shared Function Date_dd__MM__yyyy(ByRef dDate As DateTime) As String
        ' "/" in a custom format becomes the culture's date separator, so the output is month,
        ' day, year joined by whatever separator the current culture uses.
        Return DateTime.Parse(dDate.ToString(), System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat).ToString("MM/dd/yyyy")
    End Function

    Public Shared Function DateMMddyyyy(ByRef dDate As DateTime) As String
        Dim sDate As String
        ' Removing both "/" and "-" leaves eight digits, month first, whichever of the two the
        ' culture uses as its date separator.
        sDate = DateTime.Parse(dDate.ToString(), System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat).ToString("MM/dd/yyyy").Replace("/", "")
        sDate = sDate.Replace("-", "")
        Return sDate
    End Function

    Public Shared Function Date_d_MMM_yyyy(ByRef dDate As DateTime) As String
        Dim sDate As String
        ' Output is the same eight digits, month first, that DateMMddyyyy produces.
        sDate = DateTime.Parse(dDate.ToString(), System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat).ToString("MM/dd/yyyy").Replace("/", "")
        sDate = sDate.Replace("-", "")
        Return sDate
    End Function

    Public Shared Function FixNullNothing(ByRef o As Object) As Object
        ' Nothing and DBNull both become "", so callers get a value they can display or
        ' concatenate.
        If IsDBNull(o) Or IsNothing(o) Then
            Return ""
        End If
        Return o
    End Function

    Public Shared Function BetterToString(ByRef s As String) As String
        If s Is Nothing Then Return String.Empty Else Return s
    End Function

    Public Shared Function GetValue(Of T)(ByVal value As Object) As T
        ' For a value type T, returning Nothing gives its default, such as 0 or False. DirectCast
        ' needs the exact runtime type or a base type, so a boxed Integer requested as Long fails;
        ' the exception goes to clsError and result keeps T's default.
        If value Is Nothing OrElse value Is System.DBNull.Value Then
            Return Nothing
        End If
        Dim result As T
        Try
            result = DirectCast(value, T)
        Catch ex As Exception
            clsError.FormatErrorText(ex, "")
        End Try
        Return result
    End Function

    Public Shared Function dRound(ByVal dblOrig As Double, Optional ByVal lngPlaces As Long = 0) As Double
        If dblOrig = 0 Then
            dRound = 0
        Else
            ' Rounds half away from zero: the magnitude is scaled, 0.500001 is added, Int
            ' truncates, the value is scaled back and the sign restored. For dRound(-2.345, 2),
            ' 234.4999… + 0.500001 = 235.000000…, Int gives 235, so the result is -2.35. The extra
            ' 0.000001 pushes such binary near-halves over the threshold, and zero is handled
            ' first because the sign comes from dividing by Abs.
            dRound = Int(System.Math.Abs(dblOrig) * (10 ^ lngPlaces) + 0.500001) / (10 ^ lngPlaces) * _
                    (dblOrig / System.Math.Abs(dblOrig))
        End If
    End Function

    Public Shared Function CeilingMultiplier(ByVal dVal As Double, ByVal dMultiplier As Double) As Double
        ' Rounds up to a multiple: CeilingMultiplier(7, 5) = Ceiling(1.4) * 5 = 10, an exact 10
        ' stays 10, and -7 gives Ceiling(-1.4) * 5 = -5.
        Return System.Math.Ceiling(dVal / dMultiplier) * dMultiplier
    End Function

    Public Shared Function Path_FixTrailingSeparator(ByVal sPath As String, Optional ByVal sPathSeparator As String = "") As String
        Dim sEndsWith As String
        ' An empty separator means the platform's directory separator. Only the last character is
        ' compared, so a separator longer than one character is always appended.
        If sPathSeparator = "" Then
            sPathSeparator = System.IO.Path.DirectorySeparatorChar.ToString
        End If
        sEndsWith = Right(sPath, 1)
        If sEndsWith = sPathSeparator Then
            Return sPath
        Else
            Return sPath & sPathSeparator
        End If
    End Function

    Public Shared Function CreateDirectory(ByVal sDirName As String) As Boolean
        Try
            ' Directory.CreateDirectory also creates missing parent folders and does not fail when
            ' the folder already exists; any exception turns into False.
            Call IO.Directory.CreateDirectory(sDirName)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Public Shared Function Find_Unique_FileName(ByVal sPathAndFileName As String, ByVal sExtention As String) As String
        Try
            Dim sFileName As String
            Dim iCtr As Integer
            iCtr = 1
            ' Dir returns "" when no file matches, so the bare name is returned if it is free.
            ' Otherwise the suffixes 1, 2, … are tried: with report.txt and report1.txt present,
            ' "out\report" plus ".txt" returns "out\report2". The extension is never part of the
            ' returned name.
            If Dir(sPathAndFileName + sExtention) = "" Then
                Return sPathAndFileName
            End If
            Do
                sFileName = Dir(sPathAndFileName + CStr(iCtr) + sExtention)
                If sFileName = "" Then
                    Return sPathAndFileName + CStr(iCtr)
                End If
                iCtr = iCtr + 1
            Loop
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Shared Sub ResponsiveSleep(ByRef iMilliSeconds As Integer)
        Dim iCtr As Integer
        ' Sleeps in 500 ms slices and pumps the message loop after each one. The slice count is
        ' CInt(ms / 500) with halves rounded to even, so 1200 and 1250 both sleep 1000 ms, and 250
        ' or less does not sleep at all.
        For iCtr = 1 To CInt(iMilliSeconds / 500)
            Threading.Thread.Sleep(500)
            System.Windows.Forms.Application.DoEvents()
        Next
    End Sub

    Public Shared Function NumberDecimalSeparatorEnsured(ByVal value As String) As String
        ' Copy the NumberFormatInfo of the current thread.
        Dim NumberFormatInfo1 As NumberFormatInfo = New System.Globalization.CultureInfo(System.Globalization.CultureInfo.CurrentCulture.Name, False).NumberFormat
        ' Every "." and "," is swapped, thousands separators included, so "1,234.5" becomes
        ' "1.234.5" when the separator is ".".
        If NumberFormatInfo1.NumberDecimalSeparator = "," Then
            Return value.Replace("."c, ","c)
        Else
            Return value.Replace(","c, "."c)
        End If
    End Function

    Public Shared Function NumberDecimalSeparatorEnsuredOLD(ByVal value As String) As String
        ' Reads the separator from the culture the operating system was installed with, not from
        ' the thread's current culture.
        If My.Computer.Info.InstalledUICulture.NumberFormat.NumberDecimalSeparator = "," Then
            Return value.Replace("."c, ","c)
        Else
            Return value.Replace(","c, "."c)
        End If
    End Function

    Private Shared Function GetDateTimeFromDMYString(ByVal s As String, Optional ByVal Seperator As Char = "/"c) As DateTime
        ' Parts are taken as day, month and year, by index 0, 1 and 2. Fewer than three parts
        ' throws IndexOutOfRangeException, and non-numeric parts throw FormatException.
        Dim Components() As String = s.Split(Seperator)

        Dim dt As DateTime = New DateTime( _
                       Integer.Parse(Components(2)), _
                       Integer.Parse(Components(1)), _
                       Integer.Parse(Components(0)))
        Return dt

    End Function


    Public Function BitSet(ByVal Number As Long, ByVal Bit As Long) As Long
        If Bit = 31 Then
            Number = &H80000000L Or Number
        Else
            ' 2 ^ Bit is a Double that is converted to Long for the Or, so BitSet(1, 3) gives 8 Or
            ' 1 = 9; bit 31 uses the Long literal &H80000000L.
            Number = (2 ^ Bit) Or Number
        End If
        BitSet = Number
    End Function

    Public Function BitIsSet(ByVal Number As Long, ByVal Bit As Long) As Boolean
        BitIsSet = False
        If Bit = 31 Then
            If (Number And &H80000000L) <> 0 Then BitIsSet = True
        Else
            If (Number And (2 ^ Bit)) <> 0 Then BitIsSet = True
        End If
    End Function

    Public Shared Function RemoveEmptyStringInArray(ByRef OrigArray() As String) As String()
        Dim Ary() As String
        Dim i As Integer
        Ary = New String() {}

        For i = 0 To OrigArray.Length - 1
            ' Entries whose trimmed text is empty are dropped, but kept entries are copied
            ' untrimmed, and ReDim Preserve grows the result by one slot each time. Elements must
            ' not be Nothing, since Trim is called on each.
            If OrigArray(i).Trim <> "" Then
                ReDim Preserve Ary(Ary.Length)
                Ary(Ary.Length - 1) = OrigArray(i)
            End If
        Next
        RemoveEmptyStringInArray = Ary
    End Function

    Public Shared Function DistinctStringInArray(ByRef OrigArray() As String) As String()
        Dim Ary(0) As String
        Dim arlOutput As New ArrayList
        Dim i As Integer
        For i = 0 To OrigArray.Length - 1
            ' Contains uses Equals, so matching is case-sensitive and first occurrences keep their
            ' order: {"b","a","b","A"} gives {"b","a","A"}. An empty input gives an empty array.
            If Not arlOutput.Contains(OrigArray(i)) Then
                arlOutput.Add(OrigArray(i))
            End If
        Next
        ReDim Ary(arlOutput.Count - 1)
        For i = 0 To arlOutput.Count - 1
            Ary(i) = arlOutput(i)
        Next
        DistinctStringInArray = Ary
    End Function

    Public Shared Sub MarkDuplicatesInArrray(ByVal sOrigArray() As String, ByRef bMarkDuplicates() As Boolean)
        Dim vOutArr As Collection
        Dim i As Integer

        vOutArr = New Collection
        ReDim bMarkDuplicates(sOrigArray.Length - 1)
        For i = 0 To sOrigArray.Length - 1
            Try
                ' Adding a key the Collection already holds throws, so the catch marks later
                ' copies as True while each first occurrence stays False. Collection keys ignore
                ' case, so "A" after "a" counts as a duplicate, unlike in DistinctStringInArray.
                vOutArr.Add(sOrigArray(i), sOrigArray(i))
                bMarkDuplicates(i) = False
            Catch
                bMarkDuplicates(i) = True
            End Try
        Next
    End Sub

    Public Shared Sub MarkUniqueInArrray(ByVal sOrigArray() As String, ByRef bMarkUnique() As Boolean)
        Dim vOutArr As Collection
        Dim i As Integer

        vOutArr = New Collection
        ReDim bMarkUnique(sOrigArray.Length - 1)
        For i = 0 To sOrigArray.Length - 1
            Try
                ' Mirror image of MarkDuplicatesInArrray: each first occurrence is True, and later
                ' repeats that differ only in case are False.
                vOutArr.Add(sOrigArray(i), sOrigArray(i))
                bMarkUnique(i) = True
            Catch
                bMarkUnique(i) = False
            End Try
        Next
    End Sub

    Public Shared Property DefaultPrinterName() As String
        Get
            ' A new PrinterSettings starts on the system default printer, so PrinterName reports
            ' the current default.
            Dim oPS As New System.Drawing.Printing.PrinterSettings
            Return oPS.PrinterName
        End Get
        Set(ByVal Value As String)
            ' PrintUIEntry /y makes the named printer the default. Quotes are stripped from the
            ' name so it stays inside its quoted argument, and Shell returns without waiting, so
            ' reading the property right afterwards may still show the old default.
            Call Shell(String.Format("rundll32 printui.dll,PrintUIEntry /y /n ""{0}""", Replace(Value, """", "")))
        End Set
    End Property
End Class

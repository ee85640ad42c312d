Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Management
Imports System.Drawing.Printing

Public Class clsPrint
#Region " Spooling "
    Friend Shared WithEvents PrintDocument1 As New Printing.PrintDocument
    Private Shared m_sPathFileNameExt As String
    ''' <summary>
    ''' Pfad (C:\Users\<username>\AppData\Local\Temp\spool\)
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared m_sSpoolPath As String = IO.Path.Combine(System.IO.Path.GetTempPath, "spool\")
    ''' <summary>
    ''' Prefix of every spliced file. DeleteSplicedFiles searches for it, and SpliceFiles skips any
    ''' path containing it so the spliced file is never appended into itself.
    ''' </summary>
    Private Shared m_sSplicedFilePattern As String = "$__TEMP__oo"
    Private Shared m_sSplicedFileName As String

    ''' <summary>
    ''' Must match the Win32 DOC_INFO_1W layout: three wide-string pointers in this order, passed to
    ''' StartDocPrinter with level 1.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    Structure DOCINFOW
        <MarshalAs(UnmanagedType.LPWStr)> Public pDocName As String
        <MarshalAs(UnmanagedType.LPWStr)> Public pOutputFile As String
        <MarshalAs(UnmanagedType.LPWStr)> Public pDataType As String
    End Structure

    <DllImport("winspool.Drv", EntryPoint:="OpenPrinterW", SetLastError:=True, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.StdCall)> Public Shared Function OpenPrinter(ByVal src As String, ByRef hPrinter As IntPtr, ByVal pd As Int32) As Boolean
    End Function

    <DllImport("winspool.Drv", EntryPoint:="ClosePrinter", SetLastError:=True, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.StdCall)> Public Shared Function ClosePrinter(ByVal hPrinter As IntPtr) As Boolean

    End Function

    <DllImport("winspool.Drv", EntryPoint:="StartDocPrinterW", SetLastError:=True, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.StdCall)> Public Shared Function StartDocPrinter(ByVal hPrinter As IntPtr, ByVal level As Int32, ByRef pDI As DOCINFOW) As Boolean

    End Function

    <DllImport("winspool.Drv", EntryPoint:="EndDocPrinter", SetLastError:=True, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.StdCall)> Public Shared Function EndDocPrinter(ByVal hPrinter As IntPtr) As Boolean

    End Function

    <DllImport("winspool.Drv", EntryPoint:="StartPagePrinter", SetLastError:=True, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.StdCall)> Public Shared Function StartPagePrinter(ByVal hPrinter As IntPtr) As Boolean

    End Function

    <DllImport("winspool.Drv", EntryPoint:="EndPagePrinter", SetLastError:=True, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.StdCall)> Public Shared Function EndPagePrinter(ByVal hPrinter As IntPtr) As Boolean

    End Function

    <DllImport("winspool.Drv", EntryPoint:="WritePrinter", SetLastError:=True, CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.StdCall)> Public Shared Function WritePrinter(ByVal hPrinter As IntPtr, ByVal pBytes As IntPtr, ByVal dwCount As Int32, ByRef dwWritten As Int32) As Boolean

    End Function

    ''' <summary>
    ''' °Send a block of unmanaged bytes as a RAW document to the printer.
    ''' </summary>
    ''' <param name="szPrinterName">
    ''' °Name of the printer
    ''' </param>
    ''' <param name="pBytes">
    ''' °Pointer to the bytes
    ''' </param>
    ''' <param name="dwCount">
    ''' °Number of bytes
    ''' </param>
    ''' <param name="szFileName">
    ''' °Document name
    ''' </param>
    Public Shared Function SendBytesToPrinter(ByVal szPrinterName As String, ByVal pBytes As IntPtr, ByVal dwCount As Int32, ByVal szFileName As String) As Boolean
        Dim hPrinter As IntPtr
        Dim dwError As Int32
        Dim di As DOCINFOW
        Dim dwWritten As Int32
        Dim bSuccess As Boolean

        di = New DOCINFOW
        di.pDocName = szFileName
        ' RAW tells the spooler to pass the bytes to the device unchanged, so the file must
        ' already be in the printer's own language.
        di.pDataType = "RAW"
        bSuccess = False

        ' Open the printer, start a document and a page, write the bytes.
        If OpenPrinter(szPrinterName, hPrinter, 0) Then
            If StartDocPrinter(hPrinter, 1, di) Then
                If StartPagePrinter(hPrinter) Then
                    ' Only the WritePrinter result decides success. The page and the document are
                    ' still ended, so the job is closed either way.
                    bSuccess = WritePrinter(hPrinter, pBytes, dwCount, dwWritten)
                    EndPagePrinter(hPrinter)
                End If
                EndDocPrinter(hPrinter)
            End If
            ' Runs whenever OpenPrinter succeeded, so the handle is released even when starting
            ' the document or the page fails.
            ClosePrinter(hPrinter)
        End If

        ' On failure get the last error.
        If bSuccess = False Then
            ' This can be read only because the imports set SetLastError. It must be read before
            ' any other API call overwrites it.
            dwError = Marshal.GetLastWin32Error()
        End If
        Return bSuccess
    End Function

    ''' <summary>
    ''' °Send the plot-file to be printed to the printer.
    ''' </summary>
    ''' <param name="szPrinterName">
    ''' °Name of the printer
    ''' </param>
    ''' <param name="szFileName">
    ''' °plot-file
    ''' </param>
    ''' <param name="iCopies">
    ''' °Number of copies to be printed
    ''' </param>
    ''' <remarks>
    ''' Fileoperation über API
    ''' </remarks>
    Public Shared Function SendFileToPrinter(ByVal szPrinterName As String, ByVal szFileName As String, ByRef iCopies As Integer) As Boolean

        Base.clsLogToFile.WriteToErrorLog(Base.clsLogToFile.Title.Info, "PrinterName: " & szPrinterName, "")
        Base.clsLogToFile.WriteToErrorLog(Base.clsLogToFile.Title.Info, "FileName: " & szFileName, "")

        ' Open the file. 
        Dim fs As New FileStream(szFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        ' Create a BinaryReader on the file. 
        Dim br As New BinaryReader(fs)

        Dim bytes() As Byte

        'Read the contents of the file into the array. 
        bytes = br.ReadBytes(fs.Length)

        'Allocate some unmanaged memory for those bytes. 
        Dim pUnmanagedBytes As IntPtr = Marshal.AllocCoTaskMem(fs.Length)
        'Copy the managed byte array into the unmanaged array. 
        Marshal.Copy(bytes, 0, pUnmanagedBytes, CInt(fs.Length))

        Dim bSuccess As Boolean

        ' Each copy is a separate RAW job that reads the same unmanaged buffer. Only the last
        ' job's result is returned. If iCopies is zero or less, nothing is sent and the result is
        ' False.
        For i As Integer = 1 To iCopies
            bSuccess = SendBytesToPrinter(szPrinterName, pUnmanagedBytes, fs.Length, szFileName)
        Next
        'here memory is freed 
        Marshal.FreeCoTaskMem(pUnmanagedBytes)
        ' Closing the reader closes the file too, so it can be deleted.
        br.Close()
        Return bSuccess
    End Function

    ''' <summary>
    ''' Treats szPrinterName as a copy destination, so it must be a path or share that accepts a
    ''' file. Always returns True; failures surface as exceptions.
    ''' </summary>
    Public Shared Function SendFileToPrinternew(ByVal szPrinterName As String, ByVal szFileName As String, ByRef iCopies As Integer) As Boolean
        Dim objFSO As Object
        Dim icopy As Integer

        objFSO = CreateObject("Scripting.FileSystemObject")
        ' The copy after the loop is the last of the iCopies copies.
        For icopy = 2 To iCopies
            Call objFSO.Copyfile(szFileName, szPrinterName, True)
        Next
        IO.File.Copy(szFileName, szPrinterName, True)
        Return True
    End Function
    ''' <summary>
    ''' °Send a String directly to the printer. This is used to 
    ''' send escape codes.
    ''' </summary>
    ''' <param name="szPrinterName">
    ''' °Printer name 
    ''' </param>
    ''' <param name="szString">
    ''' °String that is to be send.
    ''' </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SendStringToPrinter(ByVal szPrinterName As String, ByVal szString As String) As Boolean
        Dim pBytes As IntPtr
        Dim dwCount As Int32

        ' How many characters are in the string? 
        dwCount = szString.Length()
        ' Assume that the printer is expecting ANSI text, and then   
        ' convert the string to ANSI text.                           
        'Here the string to the memory is copied
        pBytes = Marshal.StringToCoTaskMemAnsi(szString)

        ' Send the converted ANSI string to the printer.
        SendStringToPrinter = SendBytesToPrinter(szPrinterName, pBytes, dwCount, "Send String")
        ' release the allocated memory space
        Marshal.FreeCoTaskMem(pBytes)
    End Function

    ''' <summary>
    ''' Creates the spool folder if it is missing, so later GetFiles calls do not throw. Deletes
    ''' only spliced files; other plot files stay. Any IO error, such as a locked file, gives False.
    ''' </summary>
    Public Shared Function DeleteSplicedFiles() As Boolean

        Try
            If Not IO.Directory.Exists(m_sSpoolPath) Then
                IO.Directory.CreateDirectory(m_sSpoolPath)
            Else
                For Each s As String In IO.Directory.GetFiles(Base.clsUtil.Path_FixTrailingSeparator(m_sSpoolPath, ""), m_sSplicedFilePattern & "*.plt")
                    IO.File.Delete(s)
                Next
            End If
            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <remarks>
    ''' Create a unique name for the spliced file
    ''' </remarks>
    Private Shared Sub CreateUniqueFileName(ByVal sPattern As String)
        Try
            Dim sFile As String
            Dim sFileName As String
            For iCount As Integer = 1 To 1000
                sFile = m_sSplicedFilePattern + sPattern
                sFileName = sFile.Replace("*", CStr(iCount)) & ".plt"
                If Not IO.File.Exists(Base.clsUtil.Path_FixTrailingSeparator(m_sSpoolPath, "") & sFileName) Then
                    m_sSplicedFileName = sFileName
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            m_sSplicedFileName = ""
        End Try
    End Sub

    ''' <summary>
    ''' Sums the size of every file in the spool folder, not only .plt files. The spliced file is
    ''' sent and deleted only when it already exists and the total exceeds 375000000 bytes (about
    ''' 357.6 MiB). Its name is kept, so the next splice starts a new file under the same name.
    ''' </summary>
    Private Shared Sub CheckFileSize(ByVal sPrinterName As String)
        'teste die größe 
        Dim iLen As Long
        Dim sFiles() As String
        If Not IO.Directory.Exists(m_sSpoolPath) Then
            IO.Directory.CreateDirectory(m_sSpoolPath)
        Else
            sFiles = IO.Directory.GetFiles(m_sSpoolPath, "*.*")
            If IO.File.Exists(m_sSpoolPath & m_sSplicedFileName) Then
                For i As Integer = 0 To UBound(sFiles)
                    iLen = iLen + New System.IO.FileInfo(sFiles(i)).Length
                Next
                'textfile size of this PC 264MB or222MB --> test 1000 mm = 375000000
                If iLen > 375000000 Then
                    Call Spooling(sPrinterName)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends every plot file in the spool folder to the one spliced file and deletes each source,
    ''' so each plot is sent once. The size check runs first, so a full spliced file is sent before
    ''' the new plots are added.
    ''' </summary>
    Public Shared Sub SpliceFiles(ByVal sPrinterName As String)
        ' An empty name means none has been chosen yet. Once set, the name is reused on every
        ' later call.
        If m_sSplicedFileName = "" Then
            'There is no spliced file existing --> we create a unique name for the file to spooling
            CreateUniqueFileName("*")
        End If

        If IO.Directory.Exists(m_sSpoolPath) Then
            'check about the file size
            CheckFileSize(sPrinterName)

            'Get Files in the Spool-Folder
            Dim sFiles() As String = IO.Directory.GetFiles(m_sSpoolPath, "*.plt")

            For Each s As String In sFiles
                If Not s.Contains(m_sSplicedFilePattern) Then
                    Base.clsLogToFile.WriteToErrorLog(Base.clsLogToFile.Title.Info, "File: " & s, "")
                    Base.clsLogToFile.WriteToErrorLog(Base.clsLogToFile.Title.Info, "SpoolPath \ SplicedFileName: " & Base.clsUtil.Path_FixTrailingSeparator(m_sSpoolPath, "") & m_sSplicedFileName, "")

                    ' Append files to the spliced file.
                    Call DoSpliceFiles(s, Base.clsUtil.Path_FixTrailingSeparator(m_sSpoolPath, "") & m_sSplicedFileName)

                    ' Deleted only after the append returns. If appending throws, the source stays
                    ' and the next call picks it up.
                    File.Delete(s)

                End If
            Next
        End If
    End Sub
#Region "Private functions"
    ''' <summary>
    ''' Bytes are concatenated with nothing between files, and the whole input is read into memory
    ''' first.
    ''' </summary>
    Private Shared Sub DoSpliceFiles(ByRef sFileIn As String, ByRef sFileOut As String)
        Dim bytes() As Byte = IO.File.ReadAllBytes(sFileIn)
        Dim fs As IO.FileStream
        'init the fs
        If IO.File.Exists(sFileOut) Then
            fs = New FileStream(sFileOut, FileMode.Append, FileAccess.Write)
        Else
            fs = New FileStream(sFileOut, FileMode.Create, FileAccess.Write)
        End If

        fs.Write(bytes, 0, bytes.Length)

        fs.Close()
    End Sub

    ''' <summary>
    ''' Sends the spliced file as one copy and then deletes it; a file the printer did not take is
    ''' kept. If the file does not exist, only a warning is logged.
    ''' </summary>
    Public Shared Sub Spooling(ByVal sPrinterName As String)
        'spooling --> publish the print file
        If IO.File.Exists(m_sSpoolPath & m_sSplicedFileName) Then

            'copy the file; a file that could not be sent is kept
            If SendFileToPrinter(sPrinterName, m_sSpoolPath & m_sSplicedFileName, 1) = False Then Exit Sub

            'Cleaning the temporary data
            GC.Collect()
            GC.WaitForPendingFinalizers()

            'delete the file
            IO.File.Delete(m_sSpoolPath & m_sSplicedFileName)
        Else
            Base.clsLogToFile.WriteToErrorLog(Base.clsLogToFile.Title.Warn, "Plot file not found. Verify that the selected plotter functions correctly. PrinterName: " & sPrinterName, "")
        End If
    End Sub

#End Region
#End Region

#Region "Print Graphics"
    Public Shared Function PrintGraphics(ByVal sPathFileNameExt As String, ByVal sPrinterName As String, ByVal sPaperName As String, ByVal bLandscape As Boolean) As Boolean
        Dim R As Int32
        Dim PaperSize As PaperSize

        m_sPathFileNameExt = sPathFileNameExt

        Try
            ' Attached only around this Print call, and detached again when it fails too, so GraphicPrint
            ' draws the file set just above.
            AddHandler PrintDocument1.PrintPage, AddressOf GraphicPrint

            PrintDocument1.PrinterSettings.PrinterName = sPrinterName
            ' The paper is matched by its PaperKind name, e.g. "A4". The last match wins, and with
            ' no match the printer's default paper stays.
            For R = 0 To PrintDocument1.PrinterSettings.PaperSizes.Count - 1
                If PrintDocument1.PrinterSettings.PaperSizes.Item(R).Kind.ToString = sPaperName Then
                    PaperSize = PrintDocument1.PrinterSettings.PaperSizes.Item(R)
                    PrintDocument1.DefaultPageSettings.PaperSize = PaperSize
                End If

            Next R
            ' The page is turned before printing starts, for a caller asking for landscape or for a
            ' wide image; the page event is too late for it.
            Using img As Image = Image.FromFile(sPathFileNameExt)
                PrintDocument1.DefaultPageSettings.Landscape = bLandscape Or img.Width > img.Height
            End Using
            PrintDocument1.Print()
            PrintGraphics = True
        Catch ex As Exception
            Base.clsError.FormatErrorText(ex, "")
            PrintGraphics = False
        Finally
            RemoveHandler PrintDocument1.PrintPage, AddressOf GraphicPrint
        End Try
    End Function

    ''' <summary>
    ''' Printing graphic 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Shared Sub GraphicPrint(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Dim img As Image = Image.FromFile(m_sPathFileNameExt)
        ' Converts pixels to hundredths of an inch, the unit of MarginBounds. For example, 3000 px
        ' at 300 dpi gives 1000, i.e. 10 inches.
        Dim imgWidth As Double = img.Width * 100 / img.HorizontalResolution
        Dim imgHeight As Double = img.Height * 100 / img.VerticalResolution

        Dim xRatio As Double = imgWidth / e.MarginBounds.Width
        Dim yRatio As Double = imgHeight / e.MarginBounds.Height

        'Position of drawing
        If (xRatio > 1) Or (yRatio > 1) Then
            If (xRatio > yRatio) Then
                imgWidth = imgWidth / xRatio
                imgHeight = imgHeight / xRatio
            Else
                imgWidth = imgWidth / yRatio
                imgHeight = imgHeight / yRatio
            End If
        End If

        'define landscape or portrait
        If img.Width > img.Height Then
            e.PageSettings.Landscape = True
        Else
            e.PageSettings.Landscape = False
        End If

        'set graphic
        e.Graphics.DrawImage(img, 0, 0, CInt(imgWidth), CInt(imgHeight))
        img.Dispose()
    End Sub
#End Region

End Class

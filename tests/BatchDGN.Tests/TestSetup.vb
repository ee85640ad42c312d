Imports System.Reflection

' Windows Forms wants its forms on one single-threaded apartment thread.
<Assembly: Apartment(Threading.ApartmentState.STA)>

''' <summary>
''' Before any test: a folder of test files.
''' </summary>
<SetUpFixture>
Public Class TestSetup
    Public Shared Folder As String

    <OneTimeSetUp>
    Public Sub CreateFolderAndDesktop()
        Folder = Path.Combine(Path.GetTempPath(), "BatchDGN.Tests." & Process.GetCurrentProcess().Id)
        Directory.CreateDirectory(Folder)
    End Sub

    <OneTimeTearDown>
    Public Sub RemoveFolder()
        Directory.Delete(Folder, True)
    End Sub

    ''' <summary>
    ''' Makes files with the given names (a name may hold a subfolder) under a new folder.
    ''' </summary>
    Public Shared Function MakeFiles(ByVal sFolderName As String, ByVal ParamArray sNames() As String) As String()
        Dim sFolder As String = Path.Combine(Folder, sFolderName)
        Dim sFiles As New List(Of String)
        For Each sName As String In sNames
            Dim sFile As String = Path.Combine(sFolder, sName)
            Directory.CreateDirectory(Path.GetDirectoryName(sFile))
            File.WriteAllText(sFile, "design " & sName)
            sFiles.Add(sFile)
        Next
        Return sFiles.ToArray()
    End Function

    ''' <summary>
    ''' Calls a protected On... method of a control, as the control does when Windows Forms raises
    ''' that event.
    ''' </summary>
    Public Shared Sub Raise(ByVal oControl As Control, ByVal sMethod As String, ByVal oArgs As EventArgs)
        oControl.GetType().GetMethod(sMethod, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public, Nothing, New Type() {oArgs.GetType()}, Nothing).Invoke(oControl, New Object() {oArgs})
    End Sub
End Class

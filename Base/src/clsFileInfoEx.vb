''' <summary>
''' Wraps a FileInfo built from a path, leaving it Nothing if building it throws, and shows the
''' file's name, or an empty string, as its text.
''' </summary>
Public Class clsFileInfoEx
    Public FileInfo As System.IO.FileInfo = Nothing
    Public Sub New(ByVal Path As String)
        Try
            FileInfo = New System.IO.FileInfo(Path)
        Catch ex As Exception
        End Try
    End Sub
    Public Overrides Function ToString() As String
        If FileInfo Is Nothing Then Return ""
        Return FileInfo.Name
    End Function
End Class

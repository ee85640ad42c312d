' Declares the designer-generated part of a Windows Forms window: the disposal override, the
' controls it holds as WithEvents fields, and private fields for batch state, file counts, paper
' size, workbook objects and a zip helper. The disposal override releases the component container
' before the base form, and every other member here is a field declaration.
Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports System.Management
Imports System.IO
Imports Base
Imports Ionic.Zip
Imports System.Runtime.InteropServices


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is disposed only on an explicit Dispose call, where disposing is True, and
        ' only if the designer created it; on a finalizer call with False, managed components are
        ' left alone.
        Try
            If disposing Then
                If components IsNot Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            ' Placed in Finally so the base form always releases its window and resources, even if
            ' disposing the component container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring controls WithEvents lets methods of this form bind to their events through Handles
    ''' clauses.
    ''' </summary>
    Friend WithEvents optUseFolderLoadList As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtReadStartAtRow As System.Windows.Forms.TextBox
    Friend WithEvents txtReadLookUpColumn As System.Windows.Forms.TextBox
    Friend WithEvents txtReadSheetNumber As System.Windows.Forms.TextBox
    Friend WithEvents btnSelectExcelFile As System.Windows.Forms.Button
    Friend WithEvents txtReadDataFromFile As System.Windows.Forms.TextBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents btnExportToExcelSearchFolders As System.Windows.Forms.Button
    Friend WithEvents txtSelectFiles_SearchFoldersTab As System.Windows.Forms.TextBox
    Friend WithEvents txtSelectFolder_SearchFoldersTab As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btnSelectFiles_SearchFoldersTab As System.Windows.Forms.Button
    Friend WithEvents btnSelectFolder_SearchFoldersTab As System.Windows.Forms.Button
    Friend WithEvents chkUseSubFolders As System.Windows.Forms.CheckBox
    Friend WithEvents UserDGV_SearchFolders As Base.UserDGV
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents optProcessActiveDoc As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents radZipFilesIndividually As System.Windows.Forms.RadioButton
    Friend WithEvents radUseThisName As System.Windows.Forms.RadioButton
    Friend WithEvents chkUse_Spooler As System.Windows.Forms.CheckBox
#End Region

    Private m_cBatch As clsBatch 'handles the main project, the DGN file path, DXF file path, DWG Files path
    Private m_cMainFormSettings As clsMainFormSettings

    Private m_lFilesFound As Integer 'used to set status text relative to number of files found and not found.
    Private m_lFilesNotFound As Integer
    Private m_oPaperSize As PaperSize
    ''' <summary>
    ''' Shared, so every Form1 instance sees the same workbook array, while the name list on the
    ''' next line is kept per instance.
    ''' </summary>
    Public Shared m_oAllWorkbooks As Object()
    Private m_sAllFileNames As String() 'used to store names of each object in m_oAllWorkbooks
    Private m_sSplicedFileName As String
    ''' <summary>
    ''' WithEvents lets this form handle any events raised by the zip helper with Handles clauses.
    ''' </summary>
    Private WithEvents m_cIonicZip As clsIonicZip

End Class 'End Form1

' Keeps a form's window state, location and size and its child controls' values between runs, and
' stores DataTables as .resx files. Window values go through My.Settings as settings created at
' run time: AddMySetting creates them, then AddGetMySetting reads or AddSetMySetting writes. Their
' keys are the form's Name plus a suffix. Control values go through VB's SaveSetting/GetSetting
' under the "LastSettings" section, keyed by control Name alone. LoadFormSettings and
' SaveFormSettings are the matching pair, and only SaveFormSettings calls My.Settings.Save, so
' other writes to My.Settings persist once such a save runs.
Imports System.IO
Public Class clsMainFormSettings
    ''' <summary>
    ''' Suffixes appended to the form's Name: a form named Main uses MainWinState, MainWinLocation
    ''' and MainWinSize.
    ''' </summary>
    Private Const SN_WinState As String = "WinState"
    Private Const SN_WinLocation As String = "WinLocation"
    Private Const SN_WinSize As String = "WinSize"

    ''' <summary>
    ''' Creates the setting only when no property of that name exists; an existing one, with its
    ''' stored value, is left as is, so a second call with another default changes nothing.
    ''' DfltValueObj must not be Nothing, since its runtime type becomes the setting's type.
    ''' </summary>
    Public Sub AddMySetting(ByVal SetngNameStr As String, ByRef DfltValueObj As Object, _
                      Optional ByVal UserScopedBool As Boolean = True, _
                      Optional ByVal RoamingBool As Boolean = False)
        Dim SetngAttbutDctnryObj As Configuration.SettingsAttributeDictionary
        Dim ThisSetngObj As Configuration.SettingsProperty
        Dim LoadedValueObj As Configuration.SettingsPropertyValue

        With My.Settings
            If .Properties(SetngNameStr) Is Nothing Then
                SetngAttbutDctnryObj = New Configuration.SettingsAttributeDictionary()
                If UserScopedBool Then
                    SetngAttbutDctnryObj.Add(GetType(Configuration.UserScopedSettingAttribute), _
                        New Configuration.UserScopedSettingAttribute())
                Else
                    SetngAttbutDctnryObj.Add(GetType(Configuration.ApplicationScopedSettingAttribute), _
                        New Configuration.ApplicationScopedSettingAttribute())
                End If
                If RoamingBool Then
                    SetngAttbutDctnryObj.Add(GetType(Configuration.SettingsManageabilityAttribute), _
                        New Configuration.SettingsManageabilityAttribute(Configuration.SettingsManageability.Roaming))
                End If
                ' The property is writable, has no built-in default (Nothing) and is stored as a
                ' string by the local file provider, which is why the default is set by hand
                ' below.
                ThisSetngObj = _
                 New Configuration.SettingsProperty(SetngNameStr, DfltValueObj.GetType(), _
                  .Providers("LocalFileSettingsProvider"), False, Nothing, _
                  Configuration.SettingsSerializeAs.String, SetngAttbutDctnryObj, True, True)
                .Properties.Add(ThisSetngObj)
                LoadedValueObj = .PropertyValues(SetngNameStr)
                If LoadedValueObj IsNot Nothing Then
                    ' A value read before its setting existed has no type (Mono keeps it): it is read
                    ' again for the new setting.
                    .PropertyValues.Remove(SetngNameStr)
                    .PropertyValues.Add(New Configuration.SettingsPropertyValue(ThisSetngObj) With {.SerializedValue = LoadedValueObj.SerializedValue})
                ElseIf .PropertyValues.Count > 0 Then
                    ' The stored values are read already and none is for the new setting, so the
                    ' default is used as its value.
                    .PropertyValues.Add(New Configuration.SettingsPropertyValue(ThisSetngObj) With {.PropertyValue = DfltValueObj})
                ' No values are loaded yet, so reading Item makes the provider load them; the
                ' default is then put in when nothing was stored or the loaded value is only the
                ' default.
                ElseIf .Item(SetngNameStr) Is Nothing OrElse .PropertyValues(SetngNameStr).UsingDefaultValue Then
                    .PropertyValues(SetngNameStr).PropertyValue = DfltValueObj
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' DestValueObj serves first as the default for a new setting and is then overwritten with the
    ''' current setting value.
    ''' </summary>
    Public Sub AddGetMySetting(ByVal SetngNameStr As String, ByRef DestValueObj As Object, _
                               Optional ByVal UserScopedBool As Boolean = True, _
                               Optional ByVal RoamingBool As Boolean = False)
        AddMySetting(SetngNameStr, DestValueObj, UserScopedBool, RoamingBool)
        DestValueObj = My.Settings.Item(SetngNameStr)
    End Sub

    ''' <summary>
    ''' MyForm must be a Form, or the casts throw; Manual start position stops the form from
    ''' overriding the restored Location when it is shown.
    ''' </summary>
    Public Sub LoadFormSettings(ByVal MyForm As Control)
        Dim CtrlNameStr As String = MyForm.Name

        CType(MyForm, Form).StartPosition = FormStartPosition.Manual
        Const UserScopedBool As Boolean = True
        ' Kept out of the roaming profile: Mono's settings provider does not read roaming values back.
        Const RoamingBool As Boolean = False

        ' Passing a property ByRef makes VB copy the result back into it, so each line both
        ' supplies the current value as default and restores the saved one; on a first run the
        ' designer values stay.
        AddGetMySetting(CtrlNameStr & SN_WinState, CType(MyForm, Form).WindowState, UserScopedBool, RoamingBool)
        AddGetMySetting(CtrlNameStr & SN_WinLocation, MyForm.Location, UserScopedBool, RoamingBool)
        AddGetMySetting(CtrlNameStr & SN_WinSize, MyForm.Size, UserScopedBool, RoamingBool)

        GetSettingsReccursive(MyForm)

        ' A saved position with either coordinate negative, such as (-5, 100), is reset to (0, 0).
        With MyForm.Location
            If .X < 0 OrElse MyForm.Location.Y < 0 Then MyForm.Location = New Point(0, 0)
        End With
    End Sub

    ''' <summary>
    ''' Types are matched exactly with Is, so controls of derived types are neither saved nor
    ''' searched; keys are bare control names, so same-named controls on different forms share one
    ''' entry.
    ''' </summary>
    Private Sub SetSettingsReccursive(ByRef oCtrl As Control)
        Dim _ctrl As Control

        For Each _ctrl In oCtrl.Controls
            ' The tab's own controls are saved before its selected index.
            If _ctrl.[GetType] Is GetType(TabControl) Then
                SetSettingsReccursive(_ctrl)

                SaveSetting(My.Application.Info.AssemblyName, "LastSettings", _
                            _ctrl.Name, DirectCast(_ctrl, TabControl).SelectedIndex.ToString())
            ElseIf _ctrl.[GetType] Is GetType(GroupBox) Or _ctrl.[GetType] Is GetType(TabPage) Or _ctrl.[GetType] Is GetType(TableLayoutPanel) Or _
                                                                                                  _ctrl.[GetType] Is GetType(Panel) Then
                SetSettingsReccursive(_ctrl)
            ElseIf _ctrl.[GetType] Is GetType(CheckBox) Then
                SaveSetting(My.Application.Info.AssemblyName, "LastSettings", _
                            _ctrl.Name, DirectCast(_ctrl, CheckBox).Checked.ToString())
            ElseIf _ctrl.[GetType] Is GetType(ComboBox) Then
                SaveSetting(My.Application.Info.AssemblyName, "LastSettings", _
                            _ctrl.Name, DirectCast(_ctrl, ComboBox).Text)
            ElseIf _ctrl.[GetType] Is GetType(ListBox) Then
                SaveSetting(My.Application.Info.AssemblyName, "LastSettings", _
                            _ctrl.Name, _ctrl.Text)
            ElseIf _ctrl.[GetType] Is GetType(RadioButton) Then
                SaveSetting(My.Application.Info.AssemblyName, "LastSettings", _
                            _ctrl.Name, DirectCast(_ctrl, RadioButton).Checked.ToString())
            ElseIf _ctrl.[GetType] Is GetType(TextBox) Then
                SaveSetting(My.Application.Info.AssemblyName, "LastSettings", _
                            _ctrl.Name, _ctrl.Text)
            End If
        Next
    End Sub

    ''' <summary>
    ''' A new setting takes SrceValueObj as its default and then as its value; it stays in memory
    ''' until My.Settings.Save runs.
    ''' </summary>
    Public Sub AddSetMySetting(ByVal SetngNameStr As String, ByVal SrceValueObj As Object, _
                               Optional ByVal UserScopedBool As Boolean = True, _
                               Optional ByVal RoamingBool As Boolean = False)
        AddMySetting(SetngNameStr, SrceValueObj, UserScopedBool, RoamingBool)
        My.Settings.Item(SetngNameStr) = SrceValueObj
    End Sub

    ''' <summary>
    ''' Window values are written into My.Settings first, child controls straight into the VB
    ''' setting store, and the final Save writes the My.Settings values to the user's configuration.
    ''' </summary>
    Public Sub SaveFormSettings(ByVal MyForm As Control)
        Dim CtrlNameStr As String = MyForm.Name
        Const UsrBool As Boolean = True
        Const RoamBool As Boolean = False

        AddSetMySetting(CtrlNameStr & SN_WinState, CType(MyForm, Form).WindowState, UsrBool, RoamBool)
        AddSetMySetting(CtrlNameStr & SN_WinLocation, CType(MyForm, Form).Location, UsrBool, RoamBool)
        AddSetMySetting(CtrlNameStr & SN_WinSize, CType(MyForm, Form).Size, UsrBool, RoamBool)

        SetSettingsReccursive(MyForm)

        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Writes the table as a single resource, named after the table, into "&lt;TableName&gt;.resx"
    ''' in the user's application data folder; a table with an empty name is not written.
    ''' </summary>
    Public Sub SaveDtToResource(ByVal dt As DataTable)
        If dt.TableName <> "" Then
            Dim MyResourceWriter As System.Resources.ResXResourceWriter

            Dim DtSrcPathStr As String = Application.UserAppDataPath
            If Not Directory.Exists(DtSrcPathStr) Then
                Directory.CreateDirectory(DtSrcPathStr)
            End If

            MyResourceWriter = _
            New System.Resources.ResXResourceWriter(Path_FixTrailingSeparator(DtSrcPathStr, "") & dt.TableName & ".resx")

            ' Add resources
            MyResourceWriter.AddResource(dt.TableName, dt)
            ' Write the file
            MyResourceWriter.Close()
        End If

    End Sub

    ''' <summary>
    ''' Restores what SetSettingsReccursive saved, visiting controls in the same order. Without a
    ''' stored value a tab index becomes 0, check boxes and radio buttons True, and text empty.
    ''' </summary>
    Private Sub GetSettingsReccursive(ByRef oCtrl As Control)
        Dim _ctrl As Control

        For Each _ctrl In oCtrl.Controls
            If _ctrl.[GetType] Is GetType(TabControl) Then
                GetSettingsReccursive(_ctrl)

                ' A stored index that is not a number or is out of range throws here and is
                ' ignored, leaving the current tab selected.
                Try
                    DirectCast(_ctrl, TabControl).SelectTab _
                        (CInt(GetSetting(My.Application.Info.AssemblyName, "LastSettings", _ctrl.Name, "0")))
                Catch ex As Exception
                End Try

            ElseIf _ctrl.[GetType] Is GetType(GroupBox) Or _ctrl.[GetType] Is GetType(TabPage) Or _ctrl.[GetType] Is GetType(TableLayoutPanel) Or _
                                                                                                  _ctrl.[GetType] Is GetType(Panel) Then
                GetSettingsReccursive(_ctrl)
            ElseIf _ctrl.[GetType] Is GetType(CheckBox) Then
                ' CBool reads the "True"/"False" text that Checked.ToString() stored; any other
                ' stored text throws, since only the tab step is guarded.
                DirectCast(_ctrl, CheckBox).Checked = CBool(GetSetting(My.Application.Info.AssemblyName, "LastSettings", _ctrl.Name, "True"))
            ElseIf _ctrl.[GetType] Is GetType(ComboBox) Then
                DirectCast(_ctrl, ComboBox).Text = GetSetting(My.Application.Info.AssemblyName, "LastSettings", _ctrl.Name, "")
            ElseIf _ctrl.[GetType] Is GetType(ListBox) Then
                _ctrl.Text = GetSetting(My.Application.Info.AssemblyName, "LastSettings", _ctrl.Name, "")
            ElseIf _ctrl.[GetType] Is GetType(RadioButton) Then
                ' With no stored values every radio button is set to checked in turn, so with
                ' AutoCheck on only the last one in a group stays checked.
                DirectCast(_ctrl, RadioButton).Checked = CBool(GetSetting(My.Application.Info.AssemblyName, "LastSettings", _ctrl.Name, "True"))
            ElseIf _ctrl.[GetType] Is GetType(TextBox) Then
                _ctrl.Text = GetSetting(My.Application.Info.AssemblyName, "LastSettings", _ctrl.Name, "")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns True only while the stored flag is still True and at once stores "False", so later
    ''' reads in the same run return False; the change lasts beyond the run only after
    ''' My.Settings.Save.
    ''' </summary>
    <Configuration.UserScopedSettingAttribute()> _
      <Configuration.DefaultSettingValueAttribute("True")> _
    Public ReadOnly Property FirstRunOnThisPC() As Boolean
        Get
            Const SetngNameStr As String = "FirstRunOnThisPC"
            Const DfltValueObj As String = "True"
            Const UserScopedBool As Boolean = True
            Const RoamingBool As Boolean = True
            ' Starting from the string "True" makes the new setting a String whose default reads
            ' as True through CBool.
            Dim DestValueObj As Object = DfltValueObj
            AddGetMySetting(SetngNameStr, DestValueObj, UserScopedBool, RoamingBool)

            FirstRunOnThisPC = CBool(DestValueObj)
            If FirstRunOnThisPC Then
                AddSetMySetting(SetngNameStr, "False", _
                            UserScopedBool, RoamingBool)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Replaces the caller's table with the stored one whose resource key equals dt.TableName; with
    ''' no file dt is left unchanged, and dt must not be Nothing.
    ''' </summary>
    Public Sub GetDtFromResource(ByRef dt As DataTable)
        Dim resrceRdrObj As Resources.ResXResourceReader

        Dim DtSrcPathStr As String = Application.UserAppDataPath
        If Not Directory.Exists(DtSrcPathStr) Then
            Directory.CreateDirectory(DtSrcPathStr)
        End If
        DtSrcPathStr = Path_FixTrailingSeparator(DtSrcPathStr, "")

        ' Reads resources from specified file    
        If Not File.Exists(DtSrcPathStr & dt.TableName & ".resx") Then Exit Sub

        resrceRdrObj = New Resources.ResXResourceReader _
        (DtSrcPathStr & dt.TableName & ".resx")
        ' Enumerate resources
        Dim thisEntry As DictionaryEntry
        For Each thisEntry In resrceRdrObj
            If thisEntry.Key.ToString() = dt.TableName Then
                ' Because dt is ByRef, the caller's variable now refers to the table read from the
                ' file, not to the object passed in.
                dt = CType(thisEntry.Value, DataTable)
            End If
        Next
        ' Close resource reader
        resrceRdrObj.Close()

    End Sub
End Class

Imports System.Windows.Forms
Imports Res = OutlookAddIn2.My.Resources.IxratroRessources

''' <summary>
''' The Options window: a field for each setting that the resources label, in four groups, each
''' named after its setting. OK saves them and hands them to the add-in; Cancel drops them.
''' </summary>
Public Class Settings
    Inherits Form

    ''' <summary>
    ''' Names of the settings whose fields must hold a whole number of zero or more; BtnOk_Click
    ''' refuses to save while any of these fails UInteger.TryParse.
    ''' </summary>
    Private m_numbers() As String = {"stdTimeout", "uplTimeout", "defaultValidity", "maxAllowedValidity", "replaceMinSize"}
    Private m_fields As New List(Of Control)
    ''' <summary>
    ''' Top of the next group or of the buttons; addGroup moves it down past each group it adds, so
    ''' the groups stack in the order they are added and the buttons and the window height follow
    ''' the last.
    ''' </summary>
    Private m_top As Integer = 10

    Public Sub New()
        ' The culture is set before any resource string is read, so every label comes in the
        ' chosen language.
        IxratroHelper.setLanguage()
        Text = Res.BtnOptionsLabel
        addGroup(Res.Gpbox1Text, {"host", "secured", "stdTimeout", "uplTimeout"},
                 {Res.ServerAddressLabel, Res.ChkboxSslLabel, Res.StandardTimeoutLabel, Res.UploadTimeoutLabel})
        addGroup(Res.Gpbox2Text, {"userName", "pwd", "deviceId", "key"}, {Res.UsernameLabel, Res.PasswordLabel, Res.DeviceLabel, Res.License})
        addGroup(Res.Gpbox3Text, {"defaultValidity", "maxAllowedValidity"}, {Res.DefaultTTLLabel, Res.MaxTTLLabel})
        addGroup(Res.Gpbox4Text, {"replaceMinSize", "autoReplace", "lang"}, {Res.MinAutoConvertSizeLabel, Res.ChkboxAutoreplaceLabel, Res.cultureLabel})
        Dim BtnOk As New Button With {.Name = "BtnOk", .Text = Res.BtnOkLabel, .Left = 250, .Top = m_top}
        Dim BtnCancel As New Button With {.Name = "BtnCancel", .Text = Res.BtnCancelLabel, .Left = 340, .Top = m_top}
        AddHandler BtnOk.Click, AddressOf BtnOk_Click
        AddHandler BtnCancel.Click, Sub() Close()
        Controls.AddRange({BtnOk, BtnCancel})
        ' With 10 pixels for the gap below each group, the four groups of 4, 4, 2 and 3 fields
        ' move m_top from 10 to 157, 304, 395 and 514, so the buttons sit at 514 and the window is
        ' 549 high.
        ClientSize = New Drawing.Size(440, m_top + 35)
    End Sub

    Private Sub addGroup(ByVal title As String, ByVal names() As String, ByVal labels() As String)
        Dim group As New GroupBox With {.Text = title, .Left = 10, .Top = m_top, .Width = 420, .Height = 25 + 28 * names.Length}
        For i As Integer = 0 To names.Length - 1
            Dim value As String = My.Settings(names(i))
            Dim field As Control
            ' Only secured and autoReplace become check boxes, ticked when the stored text is "1"
            ' or "true" in any case.
            If names(i) = "secured" Or names(i) = "autoReplace" Then
                field = New CheckBox With {.Checked = value = "1" Or value.ToLower() = "true"}
            Else
                ' Every other setting is a text box; only pwd hides what is typed.
                field = New TextBox With {.Text = value, .UseSystemPasswordChar = names(i) = "pwd"}
            End If
            field.Name = names(i)
            ' Row i sits 28 pixels below row i-1; the first starts at 20 to clear the group's
            ' title, and its label sits 3 lower to line up with the text.
            field.SetBounds(220, 20 + 28 * i, 190, 24)
            group.Controls.Add(New Label With {.Text = labels(i), .Left = 10, .Top = 23 + 28 * i, .Width = 205})
            group.Controls.Add(field)
            ' One list holds the fields of all groups for BtnOk_Click, and each field's Name is
            ' the setting it is saved under.
            m_fields.Add(field)
        Next
        Controls.Add(group)
        m_top += group.Height + 10
    End Sub

    ''' <summary>
    ''' Nothing is saved while a number field holds something that is not a number.
    ''' </summary>
    Private Sub BtnOk_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The parsed value is only a check and is never used; an empty field, a negative number or
        ' a decimal also fails.
        Dim number As UInteger
        For Each field As Control In m_fields
            ' All number fields are checked before anything is written, so one bad field leaves
            ' every setting as it was.
            If m_numbers.Contains(field.Name) And Not UInteger.TryParse(field.Text, number) Then
                MsgBox(Res.alertNumber)
                Exit Sub
            End If
        Next
        For Each field As Control In m_fields
            If Not TypeOf field Is CheckBox Then
                My.Settings(field.Name) = field.Text
            ElseIf field.Name = "autoReplace" Then
                ' The two check boxes are stored in different forms: autoReplace as "1" or "0",
                ' which readSettings compares with 1, and secured as "True" or "False", which
                ' createRequest passes through CBool.
                My.Settings(field.Name) = If(CType(field, CheckBox).Checked, "1", "0")
            Else
                My.Settings(field.Name) = CType(field, CheckBox).Checked.ToString()
            End If
        Next
        ' Mono saves a setting that was never set as empty, so each one is set to its value first.
        For Each setting As Configuration.SettingsProperty In My.Settings.Properties
            My.Settings(setting.Name) = My.Settings(setting.Name)
        Next
        My.Settings.Save()
        ' readSettings copies the new validity and conversion choice into the add-in; settings
        ' read straight from My.Settings, such as host and authToken, need no such step.
        Globals.ThisAddIn.readSettings()
        Close()
    End Sub
End Class

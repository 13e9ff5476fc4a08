' Stand-in for Outlook, the program that loads the add-in: it creates the add-in from its dll, hands it
' the Application, raises Startup and takes its ribbon, opens mail windows whose ribbon calls the
' add-in's callbacks, and runs a WinForms message loop. Typed commands take the place of a user's
' clicks; "help" lists them.
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Office = Microsoft.Office.Core

Public Class OutlookHost
    Implements Office.IRibbonUI

    Private Const Help As String = "open TO;TO | SUBJECT | BODY | html|text | FILE;FILE   ribbon   click ID   toggle ID   edit ID TEXT" & vbLf &
        "send   sent   read N   show   window   fill NAME|INDEX TEXT   press NAME|TEXT   wait SECONDS   quit"
    Public ReadOnly Application As New Outlook.Application
    Public ReadOnly AddIn As Microsoft.Office.Tools.Outlook.OutlookAddInBase
    Private m_ribbon As Office.IRibbonExtensibility
    Private m_ribbonXml As New Dictionary(Of String, XElement)
    Private m_window As Outlook.Inspector
    Private m_windowXml As XElement
    ' The callbacks' answers, kept until the add-in invalidates the ribbon.
    Private m_answers As New Dictionary(Of String, Object)
    Private m_loop As Form

    ''' <summary>
    ''' Loads the add-in on a new thread that then runs the message loop, as Outlook's main thread.
    ''' </summary>
    Public Shared Function Start(ByVal addInPath As String, ByVal userAddress As String) As OutlookHost
        Dim host As OutlookHost = Nothing
        Dim ready As New Threading.ManualResetEvent(False)
        Dim ui As New Threading.Thread(Sub()
                                           Dim loopForm As New Form
                                           Dim handle As IntPtr = loopForm.Handle
                                           host = New OutlookHost(addInPath, userAddress, loopForm)
                                           ready.Set()
                                           System.Windows.Forms.Application.Run()
                                       End Sub)
        ui.SetApartmentState(Threading.ApartmentState.STA)
        ui.IsBackground = True
        ui.Start()
        ready.WaitOne()
        Return host
    End Function

    Private Sub New(ByVal addInPath As String, ByVal userAddress As String, ByVal loopForm As Form)
        m_loop = loopForm
        Dim user As Outlook.Recipient = New Outlook.Recipients().Add(userAddress)
        user.Resolve()
        Application.Session.CurrentUser = user
        ' As Outlook gives an add-in its own folder, the add-in's libraries are looked for beside it.
        AddHandler AppDomain.CurrentDomain.AssemblyResolve,
            Function(sender, e)
                Dim library As String = IO.Path.Combine(IO.Path.GetDirectoryName(IO.Path.GetFullPath(addInPath)), New Reflection.AssemblyName(e.Name).Name & ".dll")
                Return If(IO.File.Exists(library), Reflection.Assembly.LoadFrom(library), Nothing)
            End Function
        Dim types As Type() = Reflection.Assembly.LoadFrom(addInPath).GetTypes()
        AddIn = Activator.CreateInstance(types.First(Function(t) t.IsSubclassOf(GetType(Microsoft.Office.Tools.Outlook.OutlookAddInBase))))
        AddIn.Application = Application
        AddIn.RaiseStartup()
        m_ribbon = AddIn.RequestRibbon()
    End Sub

    ''' <summary>
    ''' Runs a command on the message loop's thread and gives what it printed; a command that opens
    ''' a dialog returns once the dialog is answered.
    ''' </summary>
    Public Function Run(ByVal command As String) As String
        Return Post(command).Result
    End Function

    Public Function Post(ByVal command As String) As Task(Of String)
        Return Post(Function() Execute(command))
    End Function

    Public Function Post(ByVal action As Func(Of String)) As Task(Of String)
        Dim done As New TaskCompletionSource(Of String)
        m_loop.BeginInvoke(Sub()
                               Try
                                   done.SetResult(action())
                               Catch ex As Exception
                                   done.SetResult("error: " & If(ex.InnerException, ex).Message)
                               End Try
                           End Sub)
        Return done.Task
    End Function

    Public ReadOnly Property Ribbon As Office.IRibbonExtensibility
        Get
            Return m_ribbon
        End Get
    End Property

    ' The window in front.
    Public ReadOnly Property Window As Outlook.Inspector
        Get
            Return m_window
        End Get
    End Property

    Public Sub Invalidate() Implements Office.IRibbonUI.Invalidate
        SyncLock m_answers
            m_answers.Clear()
        End SyncLock
    End Sub

    Private Function Execute(ByVal command As String) As String
        Dim verb As String = command.Split(" "c)(0)
        Dim rest As String = command.Substring(verb.Length).Trim()
        Dim mail As Outlook.MailItem = If(m_window Is Nothing, Nothing, m_window.CurrentItem)
        Select Case verb
            Case "open"
                Dim parts As String() = (rest & "||||").Split("|"c).Select(Function(p) p.Trim()).ToArray()
                mail = New Outlook.MailItem(Application) With {.Subject = parts(1), .Body = parts(2), .HTMLBody = parts(2)}
                If parts(3) = "text" Then mail.BodyFormat = Outlook.OlBodyFormat.olFormatPlain
                For Each name As String In parts(0).Split(";"c).Where(Function(n) n <> "")
                    mail.Recipients.Add(name)
                Next
                For Each file As String In parts(4).Split(";"c).Where(Function(f) f <> "")
                    mail.Attachments.Add(file)
                Next
                Return openWindow(mail, "Microsoft.Outlook.Mail.Compose")
            Case "read"
                Return openWindow(Application.SentItems(CInt(rest) - 1), "Microsoft.Outlook.Mail.Read")
            Case "ribbon"
                Return String.Join(vbLf, From control In ribbonControls() Select describe(control))
            Case "click", "toggle", "edit"
                Dim id As String = rest.Split(" "c)(0)
                Dim control As XElement = ribbonControls().FirstOrDefault(Function(c) c.@id = id)
                If control Is Nothing OrElse Not ask(control, "getVisible", True) Then Return id & " is not on the ribbon"
                If verb = "click" Then
                    CallByName(m_ribbon, control.@onAction, CallType.Method, New RibbonControl(id, m_window))
                ElseIf verb = "toggle" Then
                    CallByName(m_ribbon, control.@onAction, CallType.Method, New RibbonControl(id, m_window), Not ask(control, "getPressed", False))
                Else
                    CallByName(m_ribbon, control.@onChange, CallType.Method, New RibbonControl(id, m_window), rest.Substring(id.Length).Trim())
                End If
                Return verb & " " & rest & ": done"
            Case "send"
                mail.Send()
                If Not Application.SentItems.Contains(mail) Then Return "the add-in holds the mail"
                m_window.OnClose()
                m_window = Nothing
                Return "sent"
            Case "sent"
                Return String.Join(vbLf, Application.SentItems.Select(Function(m, i) (i + 1) & ": " & m.Subject & " (" & m.Attachments.Count & " attachments)"))
            Case "show"
                Return describe(mail)
            Case "window", "fill", "press"
                Return dialog(verb, rest)
            Case "quit"
                System.Windows.Forms.Application.Exit()
                Return "bye"
        End Select
        Return Help
    End Function

    Private Function openWindow(ByVal mail As Outlook.MailItem, ByVal ribbonId As String) As String
        m_window = Application.Inspectors.Add(mail)
        If Not m_ribbonXml.ContainsKey(ribbonId) Then
            m_ribbonXml(ribbonId) = XElement.Parse(m_ribbon.GetCustomUI(ribbonId))
            CallByName(m_ribbon, m_ribbonXml(ribbonId).@onLoad, CallType.Method, Me)
        End If
        m_windowXml = m_ribbonXml(ribbonId)
        Invalidate()
        m_window.OnActivate()
        Return "window opened" & vbLf & describe(mail)
    End Function

    Private Function ribbonControls() As IEnumerable(Of XElement)
        If m_windowXml Is Nothing Then Return {}
        Return m_windowXml.Descendants().Where(Function(e) e.Attribute("onAction") IsNot Nothing Or e.Attribute("onChange") IsNot Nothing)
    End Function

    ''' <summary>
    ''' The answer of the control's callback for the attribute, or its static value.
    ''' </summary>
    Private Function ask(ByVal control As XElement, ByVal attribute As String, ByVal fallback As Object) As Object
        Dim callback As String = control.Attribute(attribute)?.Value
        If callback Is Nothing Then Return If(control.Attribute(attribute.Substring(3).ToLower())?.Value, fallback)
        ' The key names only the control and its callback, not the window, whereas Office keeps
        ' the answers of each window's ribbon apart; openWindow clears the cache, so a newly
        ' opened window asks its callbacks again.
        Dim key As String = control.@id & "/" & attribute
        SyncLock m_answers
            If m_answers.ContainsKey(key) Then Return m_answers(key)
        End SyncLock
        Dim answer As Object = CallByName(m_ribbon, callback, CallType.Method, New RibbonControl(control.@id, m_window))
        SyncLock m_answers
            m_answers(key) = answer
        End SyncLock
        Return answer
    End Function

    Private Function describe(ByVal control As XElement) As String
        Dim image As Drawing.Image = ask(control, "getImage", Nothing)
        Return control.@id & ": label=" & Replace(ask(control, "getLabel", ""), vbCrLf, " / ") & " visible=" & ask(control, "getVisible", True) &
            If(control.Name.LocalName = "toggleButton", " pressed=" & ask(control, "getPressed", False), "") &
            If(control.Name.LocalName = "editBox", " text=" & ask(control, "getText", ""), "") &
            If(image Is Nothing, "", " image=" & image.Width & "x" & image.Height)
    End Function

    Private Function describe(ByVal mail As Outlook.MailItem) As String
        Dim text As New Text.StringBuilder()
        text.AppendLine("To: " & String.Join("; ", mail.Recipients.Select(Function(r) r.Name)))
        text.AppendLine("Subject: " & mail.Subject)
        text.AppendLine("Format: " & mail.BodyFormat.ToString())
        text.AppendLine("Body: " & If(mail.BodyFormat = Outlook.OlBodyFormat.olFormatHTML, mail.HTMLBody, mail.Body))
        For Each att As Outlook.Attachment In mail.Attachments.ToArray()
            text.AppendLine("Attachment: " & att.FileName & " (" & att.Size & " bytes)")
        Next
        For Each name As String In mail.PropertyAccessor.Names
            text.AppendLine("Property " & name & ": " & mail.PropertyAccessor.GetProperty(name))
        Next
        Return text.ToString().TrimEnd()
    End Function

    ''' <summary>
    ''' Works the form in front (a message box, a file dialog, the Options form) as a user would:
    ''' lists its controls, types into a field given by its name or number, presses a button or a
    ''' check box given by its name or text.
    ''' </summary>
    Private Function dialog(ByVal verb As String, ByVal rest As String) As String
        Dim form As Form = System.Windows.Forms.Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f IsNot m_loop)
        If form Is Nothing Then Return "no window is open"
        Dim controls As List(Of Control) = allControls(form).Where(Function(c) c.Visible).ToList()
        Dim target As String = rest.Split(" "c)(0)
        Dim found As Control = controls.FirstOrDefault(Function(c) c.Name = target Or c.Text.Replace("&", "") = target Or controls.IndexOf(c).ToString() = target)
        If verb = "window" Then
            ' A message box draws its text itself.
            Dim message = form.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Return form.Text & If(message Is Nothing, "", ": " & message.GetValue(form)) & vbLf &
                String.Join(vbLf, controls.Select(Function(c, i) i & " " & c.GetType().Name & " " & c.Name & " '" & c.Text & "'" &
                                                     If(TypeOf c Is CheckBox, " checked=" & CType(c, CheckBox).Checked, "")))
        ElseIf found Is Nothing Then
            Return target & " is not in the window"
        ElseIf verb = "fill" Then
            found.Text = rest.Substring(target.Length).Trim()
        ElseIf TypeOf found Is CheckBox Then
            CType(found, CheckBox).Checked = Not CType(found, CheckBox).Checked
        Else
            CType(found, Button).PerformClick()
        End If
        Return verb & " " & rest & ": done"
    End Function

    Private Function allControls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(allControls(c)))
    End Function

    Public Shared Sub Main(ByVal args As String())
        If args.Length < 2 Then
            Console.WriteLine("usage: OutlookHost.exe ADDIN.dll CURRENT_USER_ADDRESS")
            Return
        End If
        Dim host As OutlookHost = Start(args(0), args(1))
        Console.WriteLine("Outlook stand-in, " & args(1) & ". " & Help)
        ' "wait SECONDS" lets a script give the add-in's uploads time before its next command.
        Dim line As String = Console.ReadLine()
        Dim last As Task = Task.CompletedTask
        While line IsNot Nothing And line <> "quit"
            If line.StartsWith("wait ") Then
                Threading.Thread.Sleep(CDbl(line.Substring(5)) * 1000)
            Else
                last = host.Post(line).ContinueWith(Sub(t) Console.WriteLine(t.Result))
            End If
            line = Console.ReadLine()
        End While
        last.Wait()
    End Sub
End Class

''' <summary>
''' The control that a ribbon callback is given: its id, and the window as its context.
''' </summary>
Public Class RibbonControl
    Implements Office.IRibbonControl

    Private ReadOnly m_id As String
    Private ReadOnly m_context As Object

    Public Sub New(ByVal id As String, ByVal context As Object)
        m_id = id
        m_context = context
    End Sub

    Public ReadOnly Property Id As String Implements Office.IRibbonControl.Id
        Get
            Return m_id
        End Get
    End Property

    Public ReadOnly Property Context As Object Implements Office.IRibbonControl.Context
        Get
            Return m_context
        End Get
    End Property
End Class

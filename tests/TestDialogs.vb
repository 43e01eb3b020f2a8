Imports System.Reflection
Imports System.Threading

''' <summary>
''' Test helper: runs test code on one long-lived UI thread of its own, so that forms and their
''' default instances live on the thread that pumps their messages, and answers the modal dialogs
''' (MsgBox, InputBox, file and folder dialogs) that the program's code opens meanwhile.
''' </summary>
Public Module TestDialogs
    Private ReadOnly qAnswers As New Queue(Of String)
    ''' <summary>The message or prompt of each dialog answered, in order.</summary>
    Public ReadOnly Seen As New List(Of String)
    Private ReadOnly hAnswered As New HashSet(Of Form)
    Private ctlUi As Control
    ''' <summary>Called for each of the program's own forms shown modally, once, to answer it.</summary>
    Public ModalFormHandler As Action(Of Form)
    Private WithEvents tmrAnswer As System.Windows.Forms.Timer
    Private Const BF As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>Forgets queued answers and seen dialogs.</summary>
    Public Sub Reset()
        SyncLock qAnswers
            qAnswers.Clear()
            Seen.Clear()
            ModalFormHandler = Nothing
        End SyncLock
    End Sub

    ''' <summary>
    ''' Queues answers, in order: a message box takes the button named ("OK", "Yes", "No",
    ''' "Cancel"…), an InputBox the text, a file or folder dialog the path. With the queue empty a
    ''' message box gets its first button, an InputBox its default and a file dialog Cancel. A
    ''' colour, font or print dialog takes "OK" or else Cancel.
    ''' </summary>
    Public Sub Answer(ParamArray sAnswers() As String)
        SyncLock qAnswers
            For Each s As String In sAnswers
                qAnswers.Enqueue(s)
            Next
        End SyncLock
    End Sub

    ''' <summary>Runs the action on the tests' UI thread and waits for it; its exception is rethrown.</summary>
    Public Sub Ui(ByVal action As Action)
        EnsureUiThread()
        Dim exFailure As Exception = Nothing
        ctlUi.Invoke(New MethodInvoker(Sub()
                                           Try
                                               action()
                                           Catch ex As Exception
                                               exFailure = ex
                                           End Try
                                       End Sub))
        If exFailure IsNot Nothing Then Throw New Exception(exFailure.Message, exFailure)
    End Sub

    Private bShuttingDown As Boolean

    Private Sub EnsureUiThread()
        If ctlUi IsNot Nothing Then Return
        ' When the run ends, windows still open may ask whether to close ("Are you sure?" then End):
        ' from then on every message box gets its last button (No or Cancel).
        AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() bShuttingDown = True
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() bShuttingDown = True
        Dim evReady As New ManualResetEvent(False)
        Dim t As New Thread(Sub()
                                ctlUi = New Control()
                                ctlUi.CreateControl()
                                Dim h As IntPtr = ctlUi.Handle
                                tmrAnswer = New System.Windows.Forms.Timer With {.Interval = 100}
                                tmrAnswer.Start()
                                evReady.Set()
                                ' A plain message loop: when the run ends it stops and no form is closed
                                ' (the main window would ask "Are you sure?" and End).
                                Do
                                    Try
                                        Application.DoEvents()
                                    Catch ex As Exception
                                        ' An event handler's failure outside Ui() must not end the loop.
                                        Console.WriteLine("[ui] " & ex.ToString())
                                    End Try
                                    Thread.Sleep(2)
                                Loop Until bShuttingDown
                            End Sub)
        t.IsBackground = True
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        evReady.WaitOne()
    End Sub

    Private Function s_NextAnswer() As String
        SyncLock qAnswers
            If qAnswers.Count = 0 Then Return Nothing
            Return qAnswers.Dequeue()
        End SyncLock
    End Function

    Private Sub Click(ByVal f As Form, ByVal btn As Button)
        f.BeginInvoke(New MethodInvoker(AddressOf btn.PerformClick))
    End Sub

    ''' <summary>Answers the topmost open modal dialog, one a tick, each once.</summary>
    Private Sub tmrAnswer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrAnswer.Tick
        Try
            AnswerTopDialog()
        Catch ex As Exception
            Console.WriteLine("[dialog] " & ex.ToString())
        End Try
    End Sub

    Private Sub AnswerTopDialog()
        ' A dialog form may be shown again (Mono reuses a file dialog's form): each showing is answered.
        hAnswered.RemoveWhere(Function(f) f.IsDisposed OrElse Not f.Visible)
        Dim frmTop As Form = Nothing
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.Modal AndAlso f.Visible AndAlso Not hAnswered.Contains(f) Then frmTop = f
        Next
        If frmTop Is Nothing Then Return
        Dim frmTopDialog As Form = frmTop
        ' One of the program's own forms is answered by the test's handler and takes no queued answer.
        Dim sAnswer As String = If(frmTop.GetType IsNot GetType(Form) AndAlso frmTop.GetType.Name <> "MessageBoxForm" AndAlso frmTop.GetType.Name <> "DialogForm", Nothing, s_NextAnswer())
        If frmTop.GetType.Name = "MessageBoxForm" Then
            Seen.Add(CStr(frmTop.GetType.GetField("msgbox_text", BF).GetValue(frmTop)))
            Dim btns() As Button = CType(frmTop.GetType.GetField("buttons", BF).GetValue(frmTop), Button())
            If bShuttingDown Then sAnswer = btns.Last(Function(b) b IsNot Nothing).Text
            Dim btnChosen As Button = btns.FirstOrDefault(Function(b) b IsNot Nothing AndAlso (sAnswer Is Nothing OrElse b.Text = sAnswer))
            If btnChosen Is Nothing Then
                ' The queued answer names no button of this message: the first button answers it, and
                ' the mismatch is written where the test's output shows it.
                Console.WriteLine("[dialog] no button '" & sAnswer & "' in: " & Seen.Last)
                btnChosen = btns.First(Function(b) b IsNot Nothing)
            End If
            Click(frmTop, btnChosen)
        ElseIf frmTop.GetType.Name = "DialogForm" Then
            Dim dlg As Object = frmTop.GetType.GetField("owner", BF).GetValue(frmTop)
            Seen.Add(frmTop.Text)
            If TypeOf dlg Is FolderBrowserDialog Then
                If sAnswer Is Nothing Then
                    frmTop.DialogResult = DialogResult.Cancel
                Else
                    GetType(FolderBrowserDialog).GetField("selectedPath", BF).SetValue(dlg, sAnswer)
                    frmTop.DialogResult = DialogResult.OK
                End If
            ElseIf Not TypeOf dlg Is FileDialog Then
                ' A colour, font or print dialog: its OK button when answered "OK", else Cancel.
                Dim sButton As String = If(sAnswer = "OK", "OK", "Cancel")
                Dim btn As Button = frmTop.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = sButton)
                If btn IsNot Nothing Then Click(frmTop, btn) Else frmTop.DialogResult = If(sAnswer = "OK", DialogResult.OK, DialogResult.Cancel)
            Else
                If sAnswer Is Nothing Then
                    Click(frmTop, CType(GetType(FileDialog).GetField("cancelButton", BF).GetValue(dlg), Button))
                Else
                    CType(GetType(FileDialog).GetField("fileNameComboBox", BF).GetValue(dlg), ComboBox).Text = sAnswer
                    Click(frmTop, CType(GetType(FileDialog).GetField("openSaveButton", BF).GetValue(dlg), Button))
                End If
            End If
        ElseIf frmTop.GetType IsNot GetType(Form) Then
            ' One of the program's own forms shown modally: the test answers it.
            If ModalFormHandler IsNot Nothing Then ModalFormHandler(frmTop)
        Else
            ' An InputBox: a plain form with one text box and OK/Cancel buttons.
            Dim txt As TextBox = frmTop.Controls.OfType(Of TextBox)().FirstOrDefault()
            Dim btnOK As Button = frmTop.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = "OK")
            If txt Is Nothing OrElse btnOK Is Nothing Then Return
            Seen.Add(String.Join(" ", frmTop.Controls.OfType(Of Label)().Select(Function(l) l.Text)))
            If sAnswer IsNot Nothing Then txt.Text = sAnswer
            Click(frmTop, btnOK)
        End If
        hAnswered.Add(frmTopDialog)
        If Seen.Count > 0 Then Console.WriteLine("[dialog] " & Seen.Last & " -> " & If(sAnswer, "(default)"))
    End Sub
End Module

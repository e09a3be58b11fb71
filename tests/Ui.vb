Imports System.Reflection
Imports System.Threading

''' <summary>
''' Starts the program as its start command does (the Sub Main of MyType WindowsForms) on one STA
''' thread, and runs each test's steps on that thread, where My.Forms holds the program's own forms.
''' A WinForms timer on the same thread does what a user does with a modal window: it reads and
''' closes each message box, and hands each file or font dialog to the answer the test has set.
''' </summary>
Public Module Ui
    Private uiThread As Thread
    Private mainForm As Form
    Private ReadOnly shown As New List(Of String)
    Private exitHooked As Boolean

    ''' <summary>The messages shown while the program started (Form1_Load).</summary>
    Public StartMessages As List(Of String)

    ''' <summary>Set by a test before it opens a dialog; used once, for the next dialog.</summary>
    Public Answer As Action(Of CommonDialog)

    Public Sub Start()
        If uiThread IsNot Nothing AndAlso uiThread.IsAlive Then Return
        mainForm = Nothing
        TakeMessages()
        uiThread = New Thread(Sub()
                                  Dim watcher As New System.Windows.Forms.Timer With {.Interval = 50}
                                  AddHandler watcher.Tick, AddressOf Watch
                                  watcher.Start()
                                  My.MyApplication.Main(New String() {})
                              End Sub)
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.IsBackground = True
        uiThread.Start()
        If Not exitHooked Then AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf Finish
        exitHooked = True
        Dim waited As Integer = 0
        While mainForm Is Nothing
            If waited > 60000 Then Throw New TimeoutException("Form1 was not shown")
            Thread.Sleep(50)
            waited += 50
        End While
        StartMessages = TakeMessages()
    End Sub

    ''' <summary>
    ''' Runs the steps on the program's thread, and returns the texts of the message boxes that
    ''' they showed.
    ''' </summary>
    Public Function Act(steps As Action) As List(Of String)
        Start()
        TakeMessages()
        mainForm.Invoke(steps)
        Return TakeMessages()
    End Function

    ''' <summary>Waits until the program's thread has ended, as it does after its main form closes.</summary>
    Public Function Ended() As Boolean
        Return uiThread.Join(10000)
    End Function

    ''' <summary>
    ''' Disposes the program's forms on its thread when the test run ends, so that no form is left
    ''' to Mono's finalizer after its drawing library has shut down.
    ''' </summary>
    Private Sub Finish(sender As Object, e As EventArgs)
        If Not uiThread.IsAlive Then Return
        mainForm.Invoke(Sub()
                            My.Forms.frmUnicodeGaiji = Nothing
                            My.Forms.frmShiftJISGaiji = Nothing
                            My.Forms.frmVersion = Nothing
                            My.Forms.Form1 = Nothing
                        End Sub)
        Ended()
    End Sub

    Public Function TakeMessages() As List(Of String)
        SyncLock shown
            Dim taken As New List(Of String)(shown)
            shown.Clear()
            Return taken
        End SyncLock
    End Function

    ''' <summary>Reads a private field of a Mono window, where it has no public member.</summary>
    Public Function Field(target As Object, name As String) As Object
        Dim t As Type = target.GetType()
        While t.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic) Is Nothing
            t = t.BaseType
        End While
        Return t.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(target)
    End Function

    ''' <summary>Answers a file dialog as a user does: types the path into its name box and clicks its button.</summary>
    Public Function TypePath(path As String) As Action(Of CommonDialog)
        Return Sub(dialog)
                   CType(Field(dialog, "fileNameComboBox"), ComboBox).Text = path
                   CType(Field(dialog, "openSaveButton"), Button).PerformClick()
               End Sub
    End Function

    Private Sub Watch(sender As Object, e As EventArgs)
        If mainForm Is Nothing Then
            For Each f As Form In Application.OpenForms
                If f.Name = "Form1" AndAlso f.Visible Then mainForm = f
            Next
        End If
        Dim windows As Hashtable = CType(GetType(Form).Assembly.GetType("System.Windows.Forms.Hwnd").GetField("windows", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing), Hashtable)
        Dim forms As New List(Of Form)
        SyncLock windows
            For Each hwnd As Object In windows.Values
                Dim f As Form = TryCast(Control.FromHandle(CType(hwnd.GetType().GetProperty("Handle").GetValue(hwnd), IntPtr)), Form)
                If f IsNot Nothing AndAlso f.Visible AndAlso Not forms.Contains(f) Then forms.Add(f)
            Next
        End SyncLock
        For Each f As Form In forms
            If f.GetType().Name = "MessageBoxForm" Then
                SyncLock shown
                    shown.Add(CStr(Field(f, "msgbox_text")))
                End SyncLock
                CType(Field(f, "buttons"), Button())(0).PerformClick()
            ElseIf f.GetType().Name = "DialogForm" AndAlso Answer IsNot Nothing Then
                Dim answerNow As Action(Of CommonDialog) = Answer
                Answer = Nothing
                answerNow(CType(Field(f, "owner"), CommonDialog))
            End If
        Next
    End Sub
End Module

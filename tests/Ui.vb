Imports System.Reflection
Imports System.Threading
Imports EpcUnit
Imports GALREVIO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's windows on one UI thread with its message loop, as the program does, against
''' the EPC device stand-in started in this process. The main window is the program's default
''' instance, the one its start opens.
''' </summary>
Public Module Ui
    Private ReadOnly Host As Control = StartUi()

    Private Function StartUi() As Control
        Unit.Start()
        ' The driver file that the main window's Load looks for.
        IO.File.WriteAllText("C:\WINDOWS\System32\FTD2XX.DLL", "")
        Dim Made As Control = Nothing
        Dim Ready As New ManualResetEvent(False)
        Dim Loop_ As New Thread(Sub()
                                    Made = New Control()
                                    Made.CreateControl()
                                    Ready.Set()
                                    Application.Run()
                                End Sub) With {.IsBackground = True}
        Loop_.SetApartmentState(ApartmentState.STA)
        Loop_.Start()
        Ready.WaitOne()
        Return Made
    End Function

    Public Sub OnUi(ByVal Action As Action)
        Host.Invoke(Action)
    End Sub

    Public Function OnUi(Of T)(ByVal Func As Func(Of T)) As T
        Return CType(Host.Invoke(Func), T)
    End Function

    ''' <summary>
    ''' Waits up to 20 s until the condition, checked on the UI thread, holds.
    ''' </summary>
    Public Function Until(ByVal Condition As Func(Of Boolean)) As Boolean
        Dim Deadline As Date = Now.AddSeconds(20)
        Do Until OnUi(Condition)
            If Now > Deadline Then Return False
            Thread.Sleep(50)
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Clicks on the UI thread and answers the message box or dialog that the click opens.
    ''' </summary>
    Public Sub ClickAndAnswer(ByVal Click As Action, ByVal Answer As DialogResult)
        Host.BeginInvoke(Click)
        Assert.True(Until(Function() Answered(Answer)))
    End Sub

    ''' <summary>
    ''' Answers the message box or dialog that is open, on the UI thread; False when none is.
    ''' </summary>
    Public Function Answered(ByVal Answer As DialogResult) As Boolean
        Dim Box As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(F) F.Modal)
        If Box IsNot Nothing Then Box.DialogResult = Answer
        Return Box IsNot Nothing
    End Function

    ''' <summary>
    ''' A click on a check box styled as a button, which has no PerformClick.
    ''' </summary>
    Public Sub Click(ByVal Box As CheckBox)
        GetType(CheckBox).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Box, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' What a handler does after its file dialog, for the window's private fields.
    ''' </summary>
    Public Sub SetField(ByVal Main As EPC_User_Interface, ByVal Name As String, ByVal Value As Object)
        OnUi(Sub() GetType(EPC_User_Interface).GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Main, Value))
    End Sub

    ''' <summary>
    ''' The main window, connected to the unit. Unless it is already connected over that link, the
    ''' window is closed (Disconnect, Close) and opened again as the program starts it, with the last
    ''' link type in the settings: over USB the one device is picked by itself; over LAN, the address
    ''' and Connect.
    ''' </summary>
    Public Function Connected(ByVal ByLan As Boolean, Optional ByVal Afresh As Boolean = False) As EPC_User_Interface
        Dim Main As EPC_User_Interface = OnUi(Function() GALREVIO.My.MyProject.Forms.EPC_User_Interface)
        Dim Link As String = If(ByLan, "Network device", Unit.Description)
        Dim Up As Func(Of Boolean) = Function() Main.LabelStatus.Text = "Status: Connected" AndAlso Main.USBDescriptor.Text = Link AndAlso Main.LabelModuleType.Text = Unit.Description
        If Not Afresh AndAlso OnUi(Up) Then Return Main
        If OnUi(Function() Main.Visible) Then
            OnUi(Sub() Main.DisconnectToolStripMenuItem.PerformClick())
            Assert.True(Until(Function() Not Main.Timer1.Enabled))
            OnUi(Sub() Main.CloseButton.PerformClick())
        End If
        Main = OnUi(Function()
                        GALREVIO.My.MySettings.Default.LastConnectedByLAN = ByLan
                        GALREVIO.My.MyProject.Forms.EPC_User_Interface.Show()
                        Return GALREVIO.My.MyProject.Forms.EPC_User_Interface
                    End Function)
        If ByLan Then
            OnUi(Sub()
                     Main.TextBoxLanDevice.Text = "127.0.0.1"
                     Main.ButtonLanDeviceConnect.PerformClick()
                 End Sub)
        End If
        Assert.True(Until(Up))
        Return Main
    End Function
End Module

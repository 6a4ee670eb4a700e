Imports System.Threading
Imports CYBELIO.Trends.Utils.Extensions

#Region "Splash Form"

Friend Class SplashFrm

#Region "Class Varaibles"

    Public ToolTip1 As System.Windows.Forms.ToolTip

#End Region

#Region "Constructors"

    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.TopMost = False

        CenterFormOnScreen()

    End Sub

#End Region

#Region "Resize Methods"

    Private IsTopAdjusted As Boolean

#End Region

    Private Sub CenterFormOnScreen()

        Dim ScreenW As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
        Dim ScreenH As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
        Dim FormW As Integer = Me.Width
        Dim FormH As Integer = Me.Height

        ' Integer division. On a 1920x1080 screen with a 437x203 form: LocX = 741, LocY = 438,
        ' then 288 after the shift up that ShowSplash(True) asks for.
        Dim LocX As Integer = (ScreenW - FormW) \ 2
        Dim LocY As Integer = (ScreenH - FormH) \ 2

        'Move it up
        Dim adj As Integer = 150
        ' On a screen under 503 pixels high, LocY goes negative and the top is clipped.
        If _AdjTop Then LocY = LocY - adj

        ' Without Manual, Location is ignored when the form is shown.
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Location = New System.Drawing.Point(LocX, LocY)

    End Sub

#Region "Public Methods - Shared"

    ''' <summary>
    ''' Launch a new form that is run on a thread.  This is open until the
    ''' "Close" function is called to close the form
    ''' </summary>
    ''' <remarks>This sub must not be a member of the form to that the form
    ''' does not respond when it is being created.  If that occurs,
    ''' sub is not reached and the splash screen will not show periodically
    ''' </remarks>
    Public Shared Sub ShowSplash(Optional ByVal AdjTop As Boolean = False)

        _AdjTop = AdjTop
        _splashForm = Nothing

        _splashThread = New Thread(New ThreadStart(AddressOf _
                                              SplashFrm.DoShowSplash))
        ' A background thread cannot keep the process alive if CloseSplash is never called.
        _splashThread.IsBackground = True
        _splashThread.Start()

    End Sub

    ''' <summary>
    ''' The spawned thread (Splash form) can not access the UI of the main form
    ''' so the splash screen must close the form
    ''' </summary>
    Public Shared Sub CloseSplash()

        ' No splash is up when none was shown (the lockdown refusal) or it was already closed.
        If _splashThread Is Nothing Then Exit Sub
        ' The form is made on the splash thread, so wait until it exists there, or is gone:
        ' Application.Exit disposes it (Mono's from another thread, whose loop then never ends).
        SpinWait.SpinUntil(Function() (_splashForm IsNot Nothing AndAlso (_splashForm.IsHandleCreated OrElse _splashForm.IsDisposed)) OrElse Not _splashThread.IsAlive)

        'Close the splash form (a splash thread that already ended has none left)
        If _splashThread.IsAlive AndAlso Not _splashForm.IsDisposed Then
            _splashForm.InvokeIfRequired(AddressOf _splashForm.Close)

            'Wait for the splash screen thread to end
            _splashThread.Join()
        End If
        _splashThread = Nothing

    End Sub

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim parms As CreateParams = MyBase.CreateParams
            ' The flag is the Win32 WS_EX_COMPOSITED extended style, which double-buffers the form
            ' and its child controls together to cut flicker while the splash thread paints.
            parms.ExStyle = parms.ExStyle Or &H2000000
            Return parms
        End Get
    End Property

    ''' <summary>
    ''' Left empty so the background is never erased before the picture draws.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)

    End Sub

#End Region

#Region "Private Methods - Shared"


    ''' <summary>
    ''' Show a form on a new thread until it is closed
    ''' </summary>
    ''' <remarks>This sub must be within the form so that the
    ''' form can be addressed directly.</remarks>
    Private Shared Sub DoShowSplash()
        'Show the splash form
        _splashForm = New SplashFrm
        'Run a message loop for the splash form
        Application.Run(_splashForm)
    End Sub

#End Region

#Region "Private Variables - Shared"

    Private Shared _splashThread As Thread
    Private Shared _splashForm As SplashFrm
    Private Shared _AdjTop As Boolean

#End Region


End Class
#End Region

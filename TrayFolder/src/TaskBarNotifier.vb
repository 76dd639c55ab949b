''' <summary>
''' The popup that rises above the taskbar for the Notifier: it draws its background bitmap, the
''' close bitmap, the title and the text; it rises over the showing delay, stays for the staying
''' delay and goes down over the hiding delay. A click on the close bitmap raises CloseButtonClick.
''' </summary>
Public Class TaskBarNotifier
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Raised when the mouse button is released inside the close bitmap's rectangle. The form does
    ''' not hide itself in response.
    ''' </summary>
    Public Event CloseButtonClick As EventHandler
    ''' <summary>
    ''' Boxes in form coordinates that OnPaint wraps the title and the content into. Callers set
    ''' them.
    ''' </summary>
    Public TitleRectangle As Rectangle
    Public TextRectangle As Rectangle

    Private BackgroundBitmap As Bitmap
    Private CloseBitmap As Bitmap
    Private CloseLocation As Point
    Private TitleText As String = ""
    Private ContentText As String = ""
    Private ShowingDelay, StayingDelay, HidingDelay As Integer
    Private ReadOnly Clock As New Stopwatch
    Private WithEvents MoveTimer As New Timer

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.None
        Me.StartPosition = FormStartPosition.Manual
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.Name = "TaskBarNotifier"
        MoveTimer.Interval = 10
    End Sub

    ''' <summary>
    ''' The form takes the bitmap's size. PlaceAt, OnPaint and MoveTimer_Tick all read
    ''' BackgroundBitmap, so this must be called before Show.
    ''' </summary>
    Public Sub SetBackgroundBitmap(ByVal image As Image, ByVal transparencyColor As Color)
        BackgroundBitmap = New Bitmap(image)
        BackgroundBitmap.MakeTransparent(transparencyColor)
        Me.Size = BackgroundBitmap.Size
    End Sub

    Public Sub SetCloseBitmap(ByVal image As Image, ByVal transparencyColor As Color, ByVal position As Point)
        CloseBitmap = New Bitmap(image)
        CloseBitmap.MakeTransparent(transparencyColor)
        CloseLocation = position
    End Sub

    ''' <summary>
    ''' The showing and hiding delays are clamped to at least 1 ms because MoveTimer_Tick divides by
    ''' them. Restarting the clock makes a repeated call start rising again from height 0.
    ''' </summary>
    Public Overloads Sub Show(ByVal title As String, ByVal content As String, ByVal showMs As Integer, ByVal stayMs As Integer, ByVal hideMs As Integer)
        TitleText = title
        Me.Text = title
        ContentText = content
        ShowingDelay = Math.Max(1, showMs)
        StayingDelay = Math.Max(0, stayMs)
        HidingDelay = Math.Max(1, hideMs)
        Clock.Restart()
        PlaceAt(0)
        MyBase.Show()
        MoveTimer.Start()
    End Sub

    ''' <summary>
    ''' Shows the popup without taking focus from the active window.
    ''' </summary>
    Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
        Get
            Return True
        End Get
    End Property

    ' Rising, staying, then going down: the height shown follows the time since Show.
    Private Sub MoveTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles MoveTimer.Tick
        ' Example with a full height of 200: with 500 ms showing, 250 ms gives a height of 100.
        ' With show 500, stay 3000 and hide 500, 3750 ms gives (4000 - 3750) * 200 \ 500 = 100.
        Dim elapsed As Long = Clock.ElapsedMilliseconds
        Dim full As Integer = BackgroundBitmap.Height
        If elapsed < ShowingDelay Then
            PlaceAt(CInt(full * elapsed \ ShowingDelay))
        ElseIf elapsed < ShowingDelay + StayingDelay Then
            PlaceAt(full)
        ElseIf elapsed < ShowingDelay + StayingDelay + HidingDelay Then
            PlaceAt(CInt(full * (ShowingDelay + StayingDelay + HidingDelay - elapsed) \ HidingDelay))
        Else
            MoveTimer.Stop()
            Me.Hide()
        End If
    End Sub

    Private Sub PlaceAt(ByVal height As Integer)
        Dim area As Rectangle = Screen.PrimaryScreen.WorkingArea
        ' The bottom-right corner stays on the working area's bottom-right, so the form grows
        ' upward. The height is at least 1, even at 0 ms.
        Me.SetBounds(area.Right - BackgroundBitmap.Width, area.Bottom - height, BackgroundBitmap.Width, Math.Max(1, height))
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        e.Graphics.DrawImage(BackgroundBitmap, 0, 0, BackgroundBitmap.Width, BackgroundBitmap.Height)
        e.Graphics.DrawImage(CloseBitmap, CloseLocation.X, CloseLocation.Y, CloseBitmap.Width, CloseBitmap.Height)
        ' The bold copy of the font is disposed after each paint.
        Using titleFont As New Font(Me.Font, FontStyle.Bold)
            e.Graphics.DrawString(TitleText, titleFont, Brushes.Black, TitleRectangle)
        End Using
        e.Graphics.DrawString(ContentText, Me.Font, Brushes.Black, TextRectangle)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        If New Rectangle(CloseLocation, CloseBitmap.Size).Contains(e.Location) Then
            RaiseEvent CloseButtonClick(Me, EventArgs.Empty)
        End If
    End Sub

End Class

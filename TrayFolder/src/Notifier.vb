''' <summary>
''' A form where the user enters a title, a note and three delay values, then shows them in a
''' skinned TaskBarNotifier popup, either on demand or repeatedly from Timer1 once the form is
''' hidden. The constructor sets default field values and loads the popup's skin and layout before
''' any popup can appear. The button and timer handlers both check the three delays before calling
''' Show. Clicking the popup's close button closes this form, and the trackbar sets how often the
''' timer fires.
''' </summary>
Public Class Notifier

    ''' <summary>
    ''' Declared WithEvents so its CloseButtonClick event can be handled below.
    ''' </summary>
    Private WithEvents taskbarNotifier1 As TaskBarNotifier

    Public Sub New()
        '
        ' The Me.InitializeComponent call is required for Windows Forms designer support.
        '
        Me.InitializeComponent()
        Me.textBoxContent.Text = ""
        Me.textBoxTitle.Text = "Notifier"
        ' These default delays parse as integers, so a popup can be shown before the user edits
        ' anything.
        Me.textBoxDelayShowing.Text = "500"
        Me.textBoxDelayStaying.Text = "2000"
        Me.textBoxDelayHiding.Text = "500"
        Me.taskbarNotifier1 = New TaskBarNotifier()
        ' Both bitmaps are read from a Notifier folder under StartupPath, and the same magenta
        ' color goes with each one. The Bitmap constructor throws if a file is missing, so the
        ' form cannot be constructed.
        Me.taskbarNotifier1.SetBackgroundBitmap(New System.Drawing.Bitmap(IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "Notifier", "skin.bmp")), System.Drawing.Color.FromArgb(255, 0, 255))
        Me.taskbarNotifier1.SetCloseBitmap(New System.Drawing.Bitmap(IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "Notifier", "close.bmp")), System.Drawing.Color.FromArgb(255, 0, 255), New System.Drawing.Point(127, 8))
        ' These rectangles set where the title and the note are drawn on the skin.
        Me.taskbarNotifier1.TitleRectangle = New System.Drawing.Rectangle(40, 9, 70, 25)
        Me.taskbarNotifier1.TextRectangle = New System.Drawing.Rectangle(8, 41, 133, 68)
    End Sub

    Private Sub Notifier_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The timer stays off until HideButton enables it.
        Timer1.Enabled = False
        Me.Opacity = 0
        Me.Show()
        'you can use fade in/fade out effect 
        Dim i As Integer = 1
        Do While i <= 100
            Me.Opacity = i / 100
            Application.DoEvents()
            System.Threading.Thread.Sleep(1)
            i += 2
        Loop
        Me.Opacity = 1
    End Sub

    Private Sub Notifier_CloseButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles taskbarNotifier1.CloseButtonClick
        Dim tn As TaskBarNotifier = CType(sender, TaskBarNotifier)
        ' Only this form's own popup closes it.
        If tn.Equals(taskbarNotifier1) Then
            MsgBox("The Notifier for... " + Me.textBoxContent.Text + " ...is closing.")
            Me.Close()
        End If
    End Sub

    Private Sub ButtonShowPopup1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonShowPopup1.Click
        ' Each TryParse call only tests the text. Once all three pass, the Integer.Parse calls
        ' below cannot fail on the same text.
        If Not (Integer.TryParse(Me.textBoxDelayShowing.Text, Nothing)) OrElse Not (Integer.TryParse(Me.textBoxDelayStaying.Text, Nothing)) OrElse Not (Integer.TryParse(Me.textBoxDelayHiding.Text, Nothing)) Then
            MsgBox("Enter valid Delays (integers)")
        Else
            With taskbarNotifier1
                .Show(Me.textBoxTitle.Text, Me.textBoxContent.Text, Integer.Parse(Me.textBoxDelayShowing.Text), Integer.Parse(Me.textBoxDelayStaying.Text), Integer.Parse(Me.textBoxDelayHiding.Text))
            End With
        End If
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' This repeats the button's check on every tick, so an invalid delay raises a message box
        ' at each interval while the timer runs.
        If Not (Integer.TryParse(Me.textBoxDelayShowing.Text, Nothing)) OrElse Not (Integer.TryParse(Me.textBoxDelayStaying.Text, Nothing)) OrElse Not (Integer.TryParse(Me.textBoxDelayHiding.Text, Nothing)) Then
            MsgBox("Enter valid Delays (integers)")
        Else
            With taskbarNotifier1
                .Show(Me.textBoxTitle.Text, Me.textBoxContent.Text, Integer.Parse(Me.textBoxDelayShowing.Text), Integer.Parse(Me.textBoxDelayStaying.Text), Integer.Parse(Me.textBoxDelayHiding.Text))
            End With
        End If
    End Sub

    Private Sub HideButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HideButton.Click
        ' An empty note leaves the form visible with the timer stopped. A non-empty note hides the
        ' form and starts the repeating popups.
        If Me.textBoxContent.Text.Length = 0 Then
            MsgBox("You must enter a 'Notifier Note' or the Notifier will close automatically.")
            Timer1.Enabled = False
        Else
            Timer1.Enabled = True
            Me.Hide()
        End If
    End Sub

    Private Sub ExitButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitButton.Click
        Me.Close()
    End Sub

    Private Sub TrackBar1_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll
        ' The timer's tick period, in milliseconds, becomes the trackbar's value.
        Timer1.Interval = TrackBar1.Value
    End Sub

End Class

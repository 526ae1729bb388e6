''' <summary>
''' Shows a 10 by 10 grid of coloured labels for a heat table and lets four trackbars set its edge
''' temperatures. The table comes from WarmteModel through geefWarmteTabel. Its border rows and
''' columns 0 and 11 belong to the trackbars, and rows and columns 1 to 10 map onto the labels.
''' TrackBar_Scroll writes a scaled trackbar value into layers 0 and 1 of one edge. updateGUI
''' colours each label from layer 0 of its cell, from blue for cold to red for hot.
''' </summary>
Public Class Warmte
    Dim labeltabel(,) As Label
    Dim model As WarmteModel
    Private TBtemplinks As TrackBar
    Private TBtemprechts As TrackBar
    Private TBtemponder As TrackBar
    Private TBtempboven As TrackBar


    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' labeltabel is still Nothing at this point, so updateGUI must not run until the grid
        ' below has been built.
        model = New WarmteModel(Me)


        ' Add any initialization after the InitializeComponent() call.
        labeltabel = New Label(9, 9) {}
        For i As Integer = 0 To 9
            For j As Integer = 0 To 9
                labeltabel(i, j) = New Label
                labeltabel(i, j).BackColor = Color.FromArgb(0, 0, 255)
                ' Row i sets the y position and column j sets the x position, so the grid covers
                ' pixels 60 to 260.
                labeltabel(i, j).Location = New Point(60 + j * 20, 60 + i * 20)
                labeltabel(i, j).Size = New Size(20, 20)
                Me.Controls.Add(labeltabel(i, j))
            Next
        Next

        ClientSize = New Size(320, 320)

        TBtempboven = New TrackBar()
        TBtemplinks = New TrackBar()
        TBtemponder = New TrackBar()
        TBtemprechts = New TrackBar()
        plaatsTrackbar(TBtempboven, New Point(70, 20), True)
        plaatsTrackbar(TBtemplinks, New Point(20, 70), False)
        plaatsTrackbar(TBtemponder, New Point(70, 260), True)
        plaatsTrackbar(TBtemprechts, New Point(280, 70), False)

    End Sub

    ''' <summary>
    ''' All four trackbars share this handler, and sender picks which edge of the table is written.
    ''' </summary>
    Private Sub TrackBar_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim warmtes As Double(,,) = model.geefWarmteTabel
        If (sender.Equals(TBtemprechts)) Then
            For j As Integer = 0 To 11
                ' The value is scaled from 0–100 to 0–255, so 40 becomes 102.
                warmtes(j, 11, 0) = (TBtemprechts.Value * 255) / 100
                warmtes(j, 11, 1) = (TBtemprechts.Value * 255) / 100
            Next
        ElseIf (sender.Equals(TBtemplinks)) Then
            For i As Integer = 0 To 11
                warmtes(i, 0, 0) = (TBtemplinks.Value * 255) / 100
                warmtes(i, 0, 1) = (TBtemplinks.Value * 255) / 100
            Next
        ElseIf (sender.Equals(TBtempboven)) Then
            For i As Integer = 0 To 11
                warmtes(0, i, 0) = (TBtempboven.Value * 255) / 100
                warmtes(0, i, 1) = (TBtempboven.Value * 255) / 100
            Next
        Else
            For i As Integer = 0 To 11
                warmtes(11, i, 0) = (TBtemponder.Value * 255) / 100
                warmtes(11, i, 1) = (TBtemponder.Value * 255) / 100
            Next
        End If
    End Sub

    Public Sub updateGUI()
        Dim warmtes As Double(,,) = model.geefWarmteTabel
        For i As Integer = 0 To 9
            For j As Integer = 0 To 9
                ' Index +1 skips the border. For example, 50 becomes 127.5, Convert.ToInt32 rounds
                ' that to 128, and the label gets red 128 and blue 127.
                labeltabel(i, j).BackColor = Color.FromArgb(Convert.ToInt32(warmtes(i + 1, j + 1, 0)), 0, 255 - Convert.ToInt32(warmtes(i + 1, j + 1, 0)))
            Next
        Next
    End Sub

    Private Sub plaatsTrackbar(ByVal tb As TrackBar, ByVal positie As Point, ByVal horizontaal As Boolean)
        tb.Minimum = 0
        tb.Maximum = 100
        tb.TickFrequency = 10
        tb.Location = positie
        If horizontaal Then
            tb.Width = 180
            tb.Orientation = Orientation.Horizontal
        Else
            tb.Orientation = Orientation.Vertical
            tb.Height = 180
        End If
        Me.Controls.Add(tb)
        AddHandler tb.Scroll, AddressOf Me.TrackBar_Scroll
    End Sub
End Class

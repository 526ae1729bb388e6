''' <summary>
''' Drives the Warmte form and its model as the program joins them. Private parts are reached by
''' reflection; a slider moves as a user's drag moves it: its Value changes, then Scroll is raised.
''' </summary>
Public Class WarmteTests
    ''' <summary>
    ''' Both the private fields read by Veld and the protected or private methods invoked below are
    ''' instance members, so this one flag set serves every reflective lookup in these tests.
    ''' </summary>
    Private Const Verborgen As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    Private Shared Function Veld(doel As Object, naam As String) As Object
        ' A misspelt field name makes GetField return Nothing, so the test fails with an exception
        ' here rather than at an assertion.
        Return doel.GetType().GetField(naam, Verborgen).GetValue(doel)
    End Function

    Private Shared Sub Schuif(venster As Warmte, naam As String, waarde As Integer)
        Dim tb = CType(Veld(venster, naam), TrackBar)
        tb.Value = waarde
        ' Setting Value raises ValueChanged but not Scroll, so the protected OnScroll is invoked
        ' to fire the Scroll handlers.
        GetType(TrackBar).GetMethod("OnScroll", Verborgen).Invoke(tb, {EventArgs.Empty})
    End Sub

    Private Shared Function Tabel(venster As Warmte) As Double(,,)
        ' The table is indexed as (row, column, layer): 12 by 12 points in two layers, 0 and 1.
        Return CType(Veld(venster, "model"), WarmteModel).geefWarmteTabel
    End Function

    Private Shared Function Cellen(venster As Warmte) As Label(,)
        Return CType(Veld(venster, "labeltabel"), Label(,))
    End Function

    <Fact>
    Public Sub StartToontBlauwRasterEnVierSchuiversEnSluitenEindigtHetProgramma()
        ' True allows the non-public constructor; Run on this instance opens the startup form and
        ' runs its message loop.
        Dim app = Activator.CreateInstance(GetType(Warmte).Assembly.GetType("Warmte.My.MyApplication"), True)
        Dim fout As Exception = Nothing
        Dim tikken = 0
        ' A Windows Forms timer ticks on the UI thread, so its handler can inspect and close the
        ' form inside the loop started by Run.
        Dim controle As New Timer With {.Interval = 200}
        AddHandler controle.Tick,
            Sub()
                tikken += 1
                If tikken > 1 Then
                    ' The message loop still runs after the window closed.
                    controle.Stop()
                    Application.ExitThread()
                    Return
                End If
                Dim venster = Application.OpenForms("Warmte")
                Try
                    Assert.Equal("Warmte", venster.Text)
                    Dim labels = venster.Controls.OfType(Of Label)().ToList()
                    ' 100 labels form a 10 by 10 grid, one label per inner point of the 12 by 12
                    ' table.
                    Assert.Equal(100, labels.Count)
                    Assert.All(labels, Sub(l) Assert.Equal(Color.FromArgb(0, 0, 255).ToArgb(), l.BackColor.ToArgb()))
                    Dim schuivers = venster.Controls.OfType(Of TrackBar)().ToList()
                    Assert.Equal(4, schuivers.Count)
                    Assert.All(schuivers, Sub(tb) Assert.Equal({0, 100}, {tb.Minimum, tb.Maximum}))
                    Assert.All(schuivers, Sub(tb) Assert.Equal(180, If(tb.Orientation = Orientation.Horizontal, tb.Width, tb.Height)))
                Catch ex As Exception
                    ' An exception thrown in the handler would surface in the message loop, not in
                    ' this test, so it is kept and checked once Run returns.
                    fout = ex
                End Try
                ' The window is closed even after a failed check, so that Run can return.
                venster.Close()
            End Sub
        controle.Start()
        app.Run(New String() {})
        controle.Dispose()
        Assert.Null(fout)
        ' A count of 1 shows that Run returned when the window closed, before the fallback second
        ' tick.
        Assert.Equal(1, tikken)
    End Sub

    <Fact>
    Public Sub SchuiverZetZijnZijdeVanDeTabel()
        Dim venster As New Warmte()
        Schuif(venster, "TBtempboven", 50)
        Dim warmtes = Tabel(venster)
        For j = 0 To 11
            ' A value of 50 gives 50 * 255 / 100 = 127.5 along row 0, in both layers.
            Assert.Equal(127.5, warmtes(0, j, 0))
            Assert.Equal(127.5, warmtes(0, j, 1))
        Next
    End Sub

    <Fact>
    Public Sub TimerSpreidtDeWarmteEnKleurtDeCellen()
        Dim venster As New Warmte()
        Schuif(venster, "TBtempboven", 100)
        Dim raster = Cellen(venster)
        Dim grens = DateTime.Now.AddSeconds(5)
        ' DoEvents lets the form's own timer tick on this thread; the loop stops at the first
        ' repaint away from pure blue, or after 5 seconds.
        Do While raster(0, 0).BackColor.B = 255 AndAlso DateTime.Now < grens
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
        ' One step: each point below the top edge gets 255 / 4 = 63.75, red 64 and blue 191.
        For j = 0 To 9
            ' Label (0, j) shows table point (1, j + 1), because the labels skip the border.
            Assert.Equal(63.75, Tabel(venster)(1, j + 1, 0))
            Assert.Equal(Color.FromArgb(64, 0, 191).ToArgb(), raster(0, j).BackColor.ToArgb())
            Assert.Equal(Color.FromArgb(0, 0, 255).ToArgb(), raster(1, j).BackColor.ToArgb())
        Next
    End Sub

    <Fact>
    Public Sub ElkeSchuiverZetAlleenZijnEigenZijdeOpWaardeMaal255Gedeeld100()
        ' The top slider is the job's own test above.
        Dim zijden = {("TBtemplinks", -1, 0), ("TBtemponder", 11, -1), ("TBtemprechts", -1, 11)}
        For Each zijde In zijden
            Dim venster As New Warmte()
            Schuif(venster, zijde.Item1, 40)
            Dim warmtes = Tabel(venster)
            For i = 0 To 11
                For j = 0 To 11
                    Dim verwacht = If(i = zijde.Item2 OrElse j = zijde.Item3, 102.0, 0.0)
                    Assert.Equal(verwacht, warmtes(i, j, 0))
                    Assert.Equal(verwacht, warmtes(i, j, 1))
                Next
            Next
        Next
    End Sub

    <Fact>
    Public Sub HoekHoudtDeLaatstBewogenSchuiver()
        Dim venster As New Warmte()
        Schuif(venster, "TBtempboven", 100)
        Schuif(venster, "TBtemplinks", 20)
        ' Corner (0, 0) lies on both the top row and the left column, so the last slider moved
        ' sets it: first 20 * 255 / 100 = 51, then 255 after the top slider moves again.
        Assert.Equal(51.0, Tabel(venster)(0, 0, 0))
        Assert.Equal(255.0, Tabel(venster)(0, 11, 0))
        Schuif(venster, "TBtempboven", 100)
        Assert.Equal(255.0, Tabel(venster)(0, 0, 0))
        Assert.Equal(51.0, Tabel(venster)(11, 0, 0))
    End Sub

    <Fact>
    Public Sub StapLeestAlleenOudeWaardenEnLaatDeRandStaan()
        Dim venster As New Warmte()
        Dim model = CType(Veld(venster, "model"), WarmteModel)
        Dim warmtes = model.geefWarmteTabel
        For k = 0 To 11
            For laag = 0 To 1
                warmtes(0, k, laag) = 9 : warmtes(11, k, laag) = 9
                warmtes(k, 0, laag) = 9 : warmtes(k, 11, laag) = 9
            Next
        Next
        warmtes(5, 5, 0) = 4
        ' One step of the model is run directly, without waiting for the timer.
        GetType(WarmteModel).GetMethod("pasWarmteTabelAan", Verborgen).Invoke(model, Nothing)
        ' Point (5, 5) gets 0 from its zero neighbours, while each of those neighbours still reads
        ' the old 4 and gets 4 / 4 = 1. Point (1, 1) gets (9 + 9 + 0 + 0) / 4 = 4.5.
        Assert.Equal(0.0, warmtes(5, 5, 0))
        Assert.Equal({1.0, 1.0, 1.0, 1.0}, {warmtes(4, 5, 0), warmtes(6, 5, 0), warmtes(5, 4, 0), warmtes(5, 6, 0)})
        Assert.Equal(4.5, warmtes(1, 1, 0))
        For k = 0 To 11
            Assert.Equal({9.0, 9.0, 9.0, 9.0}, {warmtes(0, k, 0), warmtes(11, k, 0), warmtes(k, 0, 0), warmtes(k, 11, 0)})
        Next
    End Sub

    <Fact>
    Public Sub KleurRondtHalvenAfNaarEven()
        Dim venster As New Warmte()
        Tabel(venster)(1, 1, 0) = 127.5
        venster.updateGUI()
        ' Red 127.5 rounds to the even 128, and blue is 255 - 128 = 127.
        Assert.Equal(Color.FromArgb(128, 0, 127).ToArgb(), Cellen(venster)(0, 0).BackColor.ToArgb())
    End Sub
End Class

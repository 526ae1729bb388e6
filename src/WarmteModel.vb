Public Class WarmteModel

    ' idee voor het model: gebruik een tabel om de temperatuur van het metalen vel bij te houden
    ' deze tabel gebruiken we om iteratief de warmteverschillen nu en de volgende stap te berekenen (leren)
    ' we berekenen de waarde op de huidige index a.d.h.v. de omliggende waarden van deze index-1
    ' alle waarden van deze matrix worden initieel op 0 gezet. Omdat de rand 0 graden is starten we onze for loops vanaf 1 en eindigen we bij 10
    ' deze oplossing zou enkel werken moest de constante tijds- en plaatsstapgrootte identiek zijn. we kunnen dus niet de stap variëren afhankelijk van de grootte
    ' van het verschil dat we detecteren tussen de punten
    ' we kunnen wel de tijdstip waarop de compute gebeurt variëren

    ' deze lagere dimensionale vector zal in het geval van de waarde van 0, de waarde van 1 overschrijven. door die dimensie wel te behouden
    ' kunnen we de waardes berekenen en opslaan voor die punten zonder dat nieuwe waarden de berekening van de andere punten beïnvloeden.
    Dim warmtetabel(11, 11, 1) As Double
    Dim view As Warmte


    Sub New(ByVal form As Warmte)

        initialiseerWarmteTabel()

        'setup animations
        animatie = New Timer()
        ' The grid advances one step every 100 ms.
        animatie.Interval = 100
        animatie.Start()

        view = form

    End Sub

    ''' <summary>
    ''' This returns the array itself, not a copy, so changes made by the caller change the model.
    ''' </summary>
    Public ReadOnly Property geefWarmteTabel As Double(,,)
        Get
            Return warmtetabel
        End Get
    End Property

    Private Sub initialiseerWarmteTabel()


        For i = 0 To 11
            For j = 0 To 11
                warmtetabel(i, j, 0) = 0
                warmtetabel(i, j, 1) = 0

            Next
        Next

    End Sub

    Private Sub pasWarmteTabelAan()

        For i = 1 To 10
            For j = 1 To 10
                ' Reads only layer 0 and writes layer 1, so points updated earlier in this pass
                ' don't feed into their neighbours. Indices 0 and 11 are never written and stay at
                ' the zero-degree edge. Example: neighbours 4, 0, 0 and 0 give 1.
                warmtetabel(i, j, 1) = (warmtetabel(i + 1, j, 0) + warmtetabel(i - 1, j, 0) + warmtetabel(i, j + 1, 0) + warmtetabel(i, j - 1, 0)) / 4
            Next
        Next
        ' The copy back to layer 0 must wait until the whole grid has been computed, or the step
        ' mixes old and new values.
        For i = 1 To 10
            For j = 1 To 10
                warmtetabel(i, j, 0) = warmtetabel(i, j, 1)
            Next
        Next

    End Sub

    Private WithEvents animatie As Timer

    Private Sub Animatie_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles animatie.Tick

        pasWarmteTabelAan()
        view.updateGUI()
    End Sub

End Class

''' <summary>
''' Values the Carbon dialogs keep for the life of the program.
''' </summary>
Public Module CarbonGlobal
    ''' <summary>
    ''' The custom colours of the system colour dialog, kept between openings.
    ''' </summary>
    Public CustomColors As Integer()
End Module

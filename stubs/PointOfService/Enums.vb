' Stand-in for the POS for .NET receipt printer device (Microsoft.PointOfService): the real
' assembly ships only with the POS for .NET SDK, no NuGet feed serves it, and no printer is
' attached here. These are the enumeration members OposPrinter.vb uses, and no others.
' Print calls go to a journal file: POSPRINTER_JOURNAL, or PosPrinter.journal.txt in the temp
' folder (see PosPrinter.vb).

Namespace Microsoft.PointOfService

    ''' <summary>
    ''' Receipt is 2, as in UnifiedPOS.
    ''' </summary>
    Public Enum PrinterStation
        Receipt = 2
    End Enum

    ''' <summary>Transaction starts holding output; Normal ends the transaction.</summary>
    Public Enum PrinterTransactionControl
        Transaction
        Normal
    End Enum

    ''' <summary>The unit of the sizes given to the print calls.</summary>
    Public Enum MapMode
        Dots
        Twips
    End Enum

    Public Enum BarCodeSymbology
        Code128
    End Enum

    Public Enum BarCodeTextPosition
        Below
    End Enum

End Namespace

''' <summary>
''' Starts the example: one maintenance form over a few sample records.
''' </summary>
Module Program

    <STAThread>
    Sub Main()
        Application.EnableVisualStyles()
        Application.Run(New MainForm)
    End Sub

End Module

''' <summary>
''' How an order is shipped; the combo box lists these, and the record keeps the number.
''' </summary>
Public Enum ShippingMethod
    Ground = 1
    SecondDayAir = 2
    NextDayAir = 3
    PickUpInStore = 4
End Enum

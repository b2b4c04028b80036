Imports VelmeNex.StrataFrame.UI.Windows.Forms
Namespace Global.VelmeNex.StrataFrame.Business

    ''' <summary>
    ''' The type of every bindable control's BusinessObject.
    ''' </summary>
    Public MustInherit Class BusinessLayerBase
        Inherits System.ComponentModel.Component

        ''' <summary>
        ''' Binds the control to this object's current record and manages its read-only state.
        ''' </summary>
        Public MustOverride Sub AddToListOfBoundControls(ByVal Control As IBusinessBindable)

    End Class

End Namespace

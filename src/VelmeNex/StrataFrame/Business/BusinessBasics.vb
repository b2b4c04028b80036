Imports System.ComponentModel.Design
Imports VelmeNex.StrataFrame.UI.Windows.Forms
Namespace Global.VelmeNex.StrataFrame.Business

    Public NotInheritable Class BusinessBasics

        Private Sub New()
        End Sub

        ''' <summary>
        ''' In the designer, a control with no business object takes the primary business object of
        ''' the BaseForm that is the designer host's root. Throws where the root is not a BaseForm or
        ''' has no primary business object. At run time nothing changes.
        ''' </summary>
        Public Shared Sub DefaultBusinessObjectToFormPrimary(ByVal DesignMode As Boolean, ByRef BusinessObject As BusinessLayerBase, ByVal Host As IDesignerHost)
            If Not DesignMode OrElse BusinessObject IsNot Nothing Then Return
            Dim primary As BusinessLayer = DirectCast(Host.RootComponent, BaseForm).PrimaryBusinessObject
            If primary Is Nothing Then Throw New InvalidOperationException("The form has no primary business object.")
            BusinessObject = primary
        End Sub

    End Class

End Namespace

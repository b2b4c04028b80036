' Stand-in for DevExpress (not the real library): a small working replacement on top of Windows Forms.
Imports System.ComponentModel
Imports System.Globalization

Namespace DevExpress.XtraEditors

    ''' <summary>
    ''' A text box holding a value in EditValue and showing it as text. Typed text is committed
    ''' when the box is left or validated. Binds through EditValue and EditValueChanged.
    ''' </summary>
    Public MustInherit Class BaseDateTimeEdit
        Inherits ButtonEdit

        Private _editValue As Object

        Public Event EditValueChanged As EventHandler

        Public Property EditValue() As Object
            Get
                Return _editValue
            End Get
            Set(ByVal value As Object)
                If Object.Equals(value, _editValue) Then Return
                _editValue = value
                ShowValue()
                RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Protected MustOverride Function FormatValue() As String

        ''' <summary>Sets EditValue from the typed text where it reads as a value.</summary>
        Protected MustOverride Sub ParseText()

        Friend Sub ShowValue()
            Me.Text = FormatValue()
        End Sub

        Private Sub CommitText()
            If Me.Text = FormatValue() Then Return
            If Me.Text.Trim().Length = 0 Then Me.EditValue = Nothing Else ParseText()
            ShowValue()
        End Sub

        Protected Overrides Sub OnLeave(ByVal e As EventArgs)
            CommitText()
            MyBase.OnLeave(e)
        End Sub

        Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
            CommitText()
            MyBase.OnValidating(e)
        End Sub

        ''' <summary>Reads a date from a DateTime, or from a string in the invariant culture.</summary>
        Friend Shared Function ToDate(ByVal value As Object, ByRef result As Date) As Boolean
            If TypeOf value Is Date Then
                result = CDate(value)
                Return True
            End If
            Return TypeOf value Is String AndAlso _
             Date.TryParse(CStr(value), CultureInfo.InvariantCulture, DateTimeStyles.None, result)
        End Function
    End Class

    ''' <summary>
    ''' A box holding a date in EditValue. While EditValue is empty or equals Properties.NullDate,
    ''' the box shows Properties.NullText.
    ''' </summary>
    Public Class DateEdit
        Inherits BaseDateTimeEdit

        Public Sub New()
            MyBase.New()
            Me.Properties = New Repository.RepositoryItemDateEdit(Me)
            ShowValue()
        End Sub

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property Properties() As Repository.RepositoryItemDateEdit

        Private Function IsNullValue(ByVal value As Object) As Boolean
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return True
            Dim nullDate As Date
            Return TypeOf value Is Date AndAlso ToDate(Me.Properties.NullDate, nullDate) AndAlso CDate(value) = nullDate
        End Function

        Protected Overrides Function FormatValue() As String
            If IsNullValue(Me.EditValue) Then Return Me.Properties.NullText
            Dim value As Date
            If ToDate(Me.EditValue, value) Then Return value.ToShortDateString()
            Return Convert.ToString(Me.EditValue)
        End Function

        Protected Overrides Sub ParseText()
            Dim value As Date
            If Me.Text = Me.Properties.NullText Then
                Me.EditValue = Nothing
            ElseIf Date.TryParse(Me.Text, value) Then
                Me.EditValue = value
            End If
        End Sub
    End Class

    ''' <summary>
    ''' A box holding a DateTime in EditValue, shown as a time of day. Typed text sets the time of
    ''' the current date.
    ''' </summary>
    Public Class TimeEdit
        Inherits BaseDateTimeEdit

        Protected Overrides Function FormatValue() As String
            Dim value As Date
            If ToDate(Me.EditValue, value) Then Return value.ToLongTimeString()
            If Me.EditValue Is Nothing OrElse TypeOf Me.EditValue Is DBNull Then Return ""
            Return Convert.ToString(Me.EditValue)
        End Function

        Protected Overrides Sub ParseText()
            Dim typed As Date
            Dim current As Date
            If Date.TryParse(Me.Text, typed) Then
                If ToDate(Me.EditValue, current) Then typed = current.Date.Add(typed.TimeOfDay)
                Me.EditValue = typed
            End If
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Repository

    ''' <summary>The settings of a DateEdit. Changing NullDate or NullText redraws the editor.</summary>
    Public Class RepositoryItemDateEdit
        Private ReadOnly _owner As DateEdit
        Private _nullDate As Object
        Private _nullText As String = ""

        Friend Sub New(ByVal owner As DateEdit)
            _owner = owner
        End Sub

        Public ReadOnly Property Buttons() As New Controls.EditorButtonCollection()

        Public ReadOnly Property Mask() As New Mask.MaskProperties()

        ''' <summary>A DateTime, or a string read with the invariant culture.</summary>
        Public Property NullDate() As Object
            Get
                Return _nullDate
            End Get
            Set(ByVal value As Object)
                _nullDate = value
                _owner.ShowValue()
            End Set
        End Property

        Public Property NullText() As String
            Get
                Return _nullText
            End Get
            Set(ByVal value As String)
                _nullText = value
                _owner.ShowValue()
            End Set
        End Property
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Controls

    Public Enum ButtonPredefines
        Glyph
        Ellipsis
        Combo
        DropDown
    End Enum

    ''' <summary>A button shown beside an editor's text.</summary>
    Public Class EditorButton
        Public Sub New(ByVal kind As ButtonPredefines)
            Me.Kind = kind
        End Sub

        Public Property Kind() As ButtonPredefines
    End Class

    Public Class EditorButtonCollection
        Inherits System.Collections.ObjectModel.Collection(Of EditorButton)

        Public Sub AddRange(ByVal buttons() As EditorButton)
            For Each button As EditorButton In buttons
                Me.Add(button)
            Next
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Mask

    Public Enum AutoCompleteType
        [Default]
        None
        Strong
    End Enum

    Public Enum MaskType
        None
        DateTime
        Numeric
    End Enum

    ''' <summary>What kind of input an editor expects.</summary>
    Public Class MaskProperties
        Public Property AutoComplete() As AutoCompleteType = AutoCompleteType.Default
        Public Property MaskType() As MaskType = MaskType.None
    End Class

End Namespace

Imports System.Globalization
Imports System.IO
Namespace Global.VelmeNex.StrataFrame.UI

    ''' <summary>
    ''' Reads localized texts from Localization.txt in the program's folder. Each line holds a key, a
    ''' culture name (empty for the invariant culture) and the text, separated by tabs.
    ''' </summary>
    Public NotInheritable Class Localization

        Public Const FileName As String = "Localization.txt"

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Sets the control's PropertyToLocalize to the text of its LocalizationKey in the current
        ''' thread's UI culture.
        ''' </summary>
        Public Shared Sub SetLocalizationOnControl(ByVal Control As ILocalizable)
            Control.SetLocalization(Control.PropertyToLocalize, GetText(Control.LocalizationKey))
        End Sub

        ''' <summary>
        ''' The text of the key in the current UI culture, else in its parent cultures down to the
        ''' invariant one. A key with no such text throws KeyNotFoundException.
        ''' </summary>
        Public Shared Function GetText(ByVal Key As String) As String
            Dim path As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, FileName)
            Dim lines() As String = New String() {}
            If File.Exists(path) Then lines = File.ReadAllLines(path)
            Dim culture As CultureInfo = System.Threading.Thread.CurrentThread.CurrentUICulture
            Do
                For Each line As String In lines
                    Dim parts() As String = line.Split(ControlChars.Tab)
                    If parts.Length = 3 AndAlso parts(0) = Key AndAlso String.Equals(parts(1), culture.Name, StringComparison.OrdinalIgnoreCase) Then Return parts(2)
                Next
                If culture.Name.Length = 0 Then Exit Do
                culture = culture.Parent
            Loop
            Throw New KeyNotFoundException("No localized text for key '" & Key & "'.")
        End Function

    End Class

End Namespace

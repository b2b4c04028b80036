Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' A list control that ListControl fills from an enumeration or from a business object.
    ''' </summary>
    Public Interface IListControl
        ''' <summary>
        ''' Raised before a business object population reads the records, so that the application
        ''' can fill the business object from the parameters.
        ''' </summary>
        Event ListPopulating(ByVal e As ListPopulatingEventArgs)
        Sub RaiseListPopulatingEvent(ByVal e As ListPopulatingEventArgs)
        Property EnumItemsToOmit() As String()
        Property EnumSeparatePascalCase() As Boolean
        Property TopMostItem() As TopMostListItem
        Property SortDirection() As System.Windows.Forms.SortOrder
        Property Sorted() As Boolean
        Property PopulationDataSourceSettings() As ListPopulationSettings
        Property PopulationType() As ListPopulationType
        Property PopulationEnumName() As String
        Function ShouldSerializeEnumItemsToOmit() As Boolean
        Sub ResetEnumItemsToOmit()
        Function ShouldSerializeTopMostItem() As Boolean
        Sub ResetTopMostItem()
        Function ShouldSerializeSortDirection() As Boolean
        Sub ResetSortDirection()
        Function ShouldSerializePopulationType() As Boolean
        Sub ResetPopulationType()
        Sub PopulateList(ByVal ParamArray Parameters() As Object)
    End Interface

End Namespace

Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>
    ''' A dental procedure category as the master page saves it.
    ''' </summary>
    Public Class DentalCategoryDto
        Public Property CatDesc As String
        Public Property CatAlias As String
        Public Property Status As String
        Public Property User As String
        Public Property DcCode As String
    End Class

    ''' <summary>
    ''' One procedure of a category. CancelVal "C" marks a procedure removed from the category.
    ''' </summary>
    Public Class DentalCategoryItem
        Public Property ProDesc As String
        Public Property ProCode As String
        Public Property CancelVal As String
    End Class
End Namespace

' Pairs one field name from a book source with the prompt it feeds on the target side, and serves
' as an entry in a template control's Relations list.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_ComplementaryTemplateControlRelationInfo

#Region "Constructores"

    ''' <summary>
    ''' Declaring only this constructor removes the parameterless one, so every instance must be
    ''' created with both values, which pass through the property setters.
    ''' </summary>
    Public Sub New(ByVal pBookSourceField As String, ByVal pTargetPrompt As String)
        BookSourceField = pBookSourceField
        TargetPrompt = pTargetPrompt
    End Sub

#End Region

#Region "Atributos"

    Private mBookSourceField As String
    Private mTargetPrompt As String

#End Region

#Region "Propiedades"

    Public Property BookSourceField() As String
        Get
            Return Me.mBookSourceField
        End Get
        Set(ByVal value As String)
            Me.mBookSourceField = value
        End Set
    End Property

    Public Property TargetPrompt() As String
        Get
            Return Me.mTargetPrompt
        End Get
        Set(ByVal value As String)
            Me.mTargetPrompt = value
        End Set
    End Property

#End Region

End Class
End Namespace

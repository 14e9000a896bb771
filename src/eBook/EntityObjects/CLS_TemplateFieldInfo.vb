' Holds the settings of one eBook template field as a property bag exposed through the iField
' interface, covering layout, binding, validation, formula and help. Most members are
' auto-properties. FieldType, Length and Width go through private backing fields that normalize or
' narrow the value. Equality rests on FieldName alone, compared without regard to case, so two
' instances with different Id values can still count as equal.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects

Namespace eBook.EntityObjects
Public Class CLS_TemplateFieldInfo
    Implements iField, IEquatable(Of CLS_TemplateFieldInfo)


    Public Property Id As Integer Implements iField.Id
    Public Property Description As String = String.Empty Implements iField.Description
    Public Property SectionType As Char Implements iField.SectionType
    Public Property IsMandatory As Boolean Implements iField.IsMandatory
    Public Property HelpId As Integer Implements iField.HelpId
    Public Property HelpName As String Implements iField.HelpName
    Public Property ParentField As String = String.Empty Implements iField.ParentField
    Public Property FilterField As String = String.Empty Implements iField.FilterField
    Public Property BindingTable As Integer Implements iField.BindingTable
    Public Property BindingBookName As String Implements iField.BindingBookName
    Public Property BindingField As String = String.Empty Implements iField.BindingField
    Public Property IsKeyField As Boolean Implements iField.IsKeyField
    Public Property TemplateId As Integer Implements iField.TemplateId
    ''' <summary>
    ''' Both the getter and the setter trim and upper-case the value, so " text " is stored and
    ''' returned as "TEXT". The setter calls Trim on its argument, so assigning Nothing raises a
    ''' NullReferenceException.
    ''' </summary>
    Public Property FieldType As String Implements iField.FieldType
        Get
            Return mFieldType.Trim.ToUpper()
        End Get
        Set(ByVal value As String)
            mFieldType = value.Trim.ToUpper
        End Set
    End Property
    ''' <summary>
    ''' Starts as a non-Nothing string so that reading FieldType before any assignment does not fail
    ''' in Trim.
    ''' </summary>
    Private mFieldType As String = String.Empty
    Public Property Hide As Boolean Implements iField.Hide
    Public Property ActualizaChecka As Boolean Implements iField.ActualizaChecka
    Public Property IsPassword As Boolean Implements iField.IsPassword
    Public Property PasswordTable As Integer Implements iField.PasswordTable
    ''' <summary>
    ''' Exposed as Integer but stored in an Int16, so assigned values must lie between -32768 and
    ''' 32767. Under VB's default overflow checking, assigning 40000 raises an OverflowException in
    ''' the setter. An unset Length reads 50.
    ''' </summary>
    Public Property Length As Integer Implements iField.Length
        Get
            Return CType(mlength, Integer)
        End Get
        Set(ByVal value As Integer)
            mlength = CType(value, Int16)
        End Set
    End Property
    Private mlength As Int16 = 50

    Public Property Validation As String = String.Empty Implements iField.Validation
    Public Property TabIndex As Integer Implements iField.TabIndex
    Public Property BaseField As Integer Implements iField.BaseField
    Public Property WebService As String = String.Empty Implements iField.WebService
    Public Property Unique As Boolean Implements iField.Unique
    Public Property Multiple As Boolean Implements iField.Multiple
    Public Property Formula As String = String.Empty Implements iField.Formula
    Public Property Letter As String = String.Empty Implements iField.Letter
    Public Property CalculationOrder As Integer Implements iField.CalculationOrder
    Public Property [ReadOnly] As Boolean Implements iField.ReadOnly
    Public Property Definitive As Boolean Implements iField.Definitive
    Public Property FieldName As String = String.Empty Implements iField.FieldName
    Public Property Documentation As String = String.Empty Implements iField.Documentation
    Public Property SpecialValidation As String = String.Empty Implements iField.SpecialValidation
    Public Property SpecialFunction As String = String.Empty Implements iField.SpecialFunction
    Public Property AutomaticSpecialFunction As Boolean Implements iField.AutomaticSpecialFunction
    Public Property LinkToBook As Integer Implements iField.LinkToBook
    Public Property LinkToBookName As String Implements iField.LinkToBookName
    Public Property View As Integer Implements iField.View
    Public Property DefaultValue As String = String.Empty Implements iField.DefaultValue
    Public Property HourType As Boolean Implements iField.HourType
    Public Property PageIndex As Integer Implements iField.PageIndex
    Public Property Coord_X As Integer Implements iField.Coord_X
    Public Property Coord_Y As Integer Implements iField.Coord_Y
    ''' <summary>
    ''' Uses the same Int16 narrowing and range limit as Length. An unset Width reads 112.
    ''' </summary>
    Public Property Width As Integer Implements iField.Width
        Get
            Return CType(mwidth, Integer)
        End Get
        Set(ByVal value As Integer)
            mwidth = CType(value, Int16)
        End Set
    End Property
    Private mwidth As Int16 = 112
    Public Property IsTotalizable As Boolean Implements iField.IsTotalizable
    Public Property MultiLine As Boolean Implements iField.MultiLine
    Public Property IsEmail As Boolean Implements iField.IsEmail
    Public Property EnvironmentVariable As CLS_EnvironmentVariables.eVariable Implements iField.EnvironmentVariable
    Public Property DisplayFormat As String = String.Empty Implements iField.DisplayFormat
    Public Property FunctionInParameters As String = String.Empty Implements iField.FunctionInParameters
    Public Property FunctionOutParameters As String = String.Empty Implements iField.FunctionOutParameters

    ''' <summary>
    ''' Compares FieldName only and ignores Id, TemplateId and every other property. Collection
    ''' methods that use IEquatable, such as List(Of T).Contains and IndexOf, therefore match fields
    ''' by name. A Nothing argument returns False.
    ''' </summary>
    Public Overloads Function Equals(other As CLS_TemplateFieldInfo) As Boolean Implements IEquatable(Of CLS_TemplateFieldInfo).Equals
        If Me Is Nothing OrElse other Is Nothing Then
            Return False
        End If

        ' Reference test on the two strings: it returns True at once when both hold the same
        ' instance, and also when both names are Nothing.
        If Me.FieldName Is other.FieldName Then
            Return True
        End If

        ' Case-insensitive comparison under the current culture, so "Amount" and "AMOUNT" give 0
        ' and count as equal. If exactly one name is Nothing, Compare returns a nonzero value and
        ' the result is False.
        Return (String.Compare(Me.FieldName, other.FieldName, True) = 0)
    End Function
End Class
End Namespace

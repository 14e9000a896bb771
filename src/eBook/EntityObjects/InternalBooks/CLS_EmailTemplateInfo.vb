' Holds one email template: its name, sender, display name, subject, body, the program section it
' belongs to, the file paths to attach and the recipient list. The constructor sets the five main
' text properties to empty strings, so they never start as Nothing. The attributes only shape how
' a designer property grid shows the data. ReadOnly(True) stops editing in the grid, not in code.
Imports System.Collections.Generic
Imports System.ComponentModel

Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_EmailTemplateInfo

#Region "Declaraciones"

    ''' <summary>
    ''' Only these five strings are set here; ProgramSec stays Nothing, and FilesPath and
    ''' Destinatarios stay Nothing until assigned.
    ''' </summary>
    Public Sub New()
        Name = String.Empty
        EmailSender = String.Empty
        DisplayName = String.Empty
        Subject = String.Empty
        Body = String.Empty
    End Sub


    ''' <summary>
    ''' Numbering starts at 1, so the default 0 of an unset MailTypes value matches no member.
    ''' </summary>
    Public Enum MailTypes
        Minetra = 1
        Integrador = 2
        ValidaNET = 3
        ReciboNET = 4
    End Enum

#End Region

#Region "Propiedades"

    Public Property Id As Integer

    <DisplayName("Nombre"),
    Category("Datos"),
    DesignOnly(False),
    Bindable(True),
    Browsable(True),
    Description("Nombre"),
    [ReadOnly](True)>
    Public Property Name As String

    <DisplayName("Remitente"),
    Category("Datos"),
    DesignOnly(False),
    Bindable(True),
    Browsable(True),
    Description("Remitente"),
    [ReadOnly](True)>
    Public Property EmailSender As String


    <DisplayName("Nombre a Mostrar"),
    Category("Datos"),
    DesignOnly(False),
    Bindable(True),
    Browsable(True),
    Description("Nombre a Mostrar"),
    [ReadOnly](True)>
    Public Property DisplayName As String

    <DisplayName("Asunto"),
    Category("Datos"),
    DesignOnly(False),
    Bindable(True),
    Browsable(True),
    Description("Asunto"),
    [ReadOnly](True)>
    Public Property Subject As String

    ''' <summary>
    ''' Browsable(False) keeps the body, which may be long, out of the property grid, while the
    ''' shorter fields stay visible.
    ''' </summary>
    <DisplayName("Cuerpo del correo"),
    Category("Datos"),
    DesignOnly(False),
    Bindable(True),
    Browsable(False),
    Description("Cuerpo"),
    [ReadOnly](True)>
    Public Property Body As String

    ''' <summary>
    ''' DesignOnly(True) marks this as a design-time property.
    ''' </summary>
    <DisplayName("Seccion del programa"),
    Category("Datos"),
    DesignOnly(True),
    Bindable(True),
    Browsable(False),
    Description("Seccion del programa"),
    [ReadOnly](True)>
    Public Property ProgramSec As String

    <DisplayName("Id de la seccion"),
    Category("Datos"),
    DesignOnly(True),
    Bindable(True),
    Browsable(False),
    Description("Id de la seccion"),
    [ReadOnly](True)>
    Public Property IdSec As Integer

    ''' <summary>
    ''' Indica si el correo debe usarse mediante el webservice de minetra.
    ''' </summary>
    <DisplayName("Enviar x WebService"),
    Category("Datos"),
    DesignOnly(False),
    Bindable(True),
    Browsable(True),
    Description("Indica si el correo debe usarse mediante el webservice de minetra."),
    [ReadOnly](True)>
    Public Property SendViaMinetraWebService As Boolean

    ''' <summary>
    ''' Nothing until assigned, so callers must create the list before adding paths.
    ''' </summary>
    Public Property FilesPath As List(Of String)

    Public Property Destinatarios As List(Of String)

#End Region


End Class
End Namespace

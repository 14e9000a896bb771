Imports LORVAVEX.PROCNASA

Namespace eBook
''' <summary>
''' Propiedades generales de controles dinámicos
''' </summary>


Public Class CLS_ControlBase


    Private _ID As Integer

    Public Sub New()
        Me.Width = 110
    End Sub

    ''' <summary>
    ''' Propiedades generales de controles dinámicos
    ''' </summary>
    Public Property ID() As Integer
        Get
            Return _ID
        End Get
        Set(ByVal Value As Integer)
            _ID = Value
        End Set
    End Property

    ''' <summary>
    ''' Etiqueta
    ''' </summary>
    Private _descripcion As String = String.Empty

    ''' <summary>
    ''' Etiqueta
    ''' </summary>
    Public Property Descripcion() As String
        Get
            Return _descripcion.Trim
        End Get
        Set(ByVal Value As String)
            _descripcion = Mid(Value, 1, 50)
        End Set
    End Property

    ''' <summary>
    ''' Flag obligatorio
    ''' </summary>
    Private _obligatorio As String = "N"

    ''' <summary>
    ''' Flag obligatorio
    ''' </summary>
    Public Property Obligatorio() As String
        Get
            Return _obligatorio
        End Get
        Set(ByVal Value As String)
            _obligatorio = Mid(Value, 1, 1)
        End Set
    End Property

    ''' <summary>
    ''' Configuracion de alineamiento: Derecha, Izquierda, Centro Ej: Para el texto en el control.
    ''' </summary>
    Private _configuracion As Integer = 0

    ''' <summary>
    ''' Configuracion de alineamiento: Derecha, Izquierda, Centro Ej: Para el texto en el control.
    ''' </summary>
    Public Property Configuracion() As Integer
        Get
            Return _configuracion
        End Get
        Set(ByVal Value As Integer)
            _configuracion = Value
        End Set
    End Property

    ''' <summary>
    ''' Cuando selecciona el usuario "Campo base" mediante formulario el campo se convierte en campo base.
    ''' </summary>
    Private _esCampoBase As String = "N"

    ''' <summary>
    ''' Cuando selecciona el usuario "Campo base" mediante formulario el campo se convierte en campo base.
    ''' </summary>
    Public Property esCampoBase() As String
        Get
            Return _esCampoBase.Trim
        End Get
        Set(ByVal Value As String)
            _esCampoBase = Mid(Value, 1, 1)
        End Set
    End Property

    ''' <summary>
    ''' Cuando el usuario define una dependencia entre dos campos el control que depende se muestra cuando el control padre cumple las condiciones seleccionadas.
    ''' </summary>
    Private _campo_padre As String = String.Empty

    ''' <summary>
    ''' Cuando el usuario define una dependencia entre dos campos el control que depende se muestra cuando el control padre cumple las condiciones seleccionadas.
    ''' </summary>
    Public Property Campo_Padre() As String
        Get
            Return _campo_padre.Trim
        End Get
        Set(ByVal Value As String)
            _campo_padre = Mid(Value, 1, 50)
        End Set
    End Property

    Private _campo_filtro As String = String.Empty

    Public Property Campo_Filtro() As String
        Get
            Return _campo_filtro.Trim
        End Get
        Set(ByVal Value As String)
            _campo_filtro = Mid(Value, 1, 50)
        End Set
    End Property

    ''' <summary>
    ''' Llaves de la tabla BNG para identificar las listas desplegables o campos de relaciones entre BNG [desplegables, multiconsulta]
    ''' </summary>
    Private _tabla_bng As Integer

    ''' <summary>
    ''' Llaves de la tabla BNG para identificar las listas desplegables o campos de relaciones entre BNG [desplegables, multiconsulta]
    ''' </summary>
    Public Property Tabla_BNG() As Integer
        Get
            Return _tabla_bng
        End Get
        Set(ByVal Value As Integer)
            _tabla_bng = Value
        End Set
    End Property

    ''' <summary>
    ''' Forma de obtener el nombre de la tabla BNG ld, multiconsulta
    ''' </summary>
    Private _nombre_campo_bng As String = String.Empty

    ''' <summary>
    ''' Forma de obtener el nombre de la tabla BNG ld, multiconsulta
    ''' </summary>
    Public Property Nombre_Campo_BNG() As String
        Get
            Return _nombre_campo_bng.Trim
        End Get
        Set(ByVal Value As String)
            _nombre_campo_bng = Mid(Value, 1, 50)
        End Set
    End Property

    ''' <summary>
    ''' BNG: Es un campo llave de un objeto lo que significaría qué si es campo llave se puede buscar en la tabla de BNG.
    ''' </summary>
    Private _es_campo_llave_bng As String = "N"

    ''' <summary>
    ''' BNG: Es un campo llave de un objeto lo que significaría qué si es campo llave se puede buscar en la tabla de BNG.
    ''' </summary>
    Public Property Es_Campo_Llave_BNG() As String
        Get
            Return _es_campo_llave_bng.Trim
        End Get
        Set(ByVal Value As String)
            _es_campo_llave_bng = Mid(Value, 1, 2)
        End Set
    End Property

    ''' <summary>
    ''' Llave a la plantilla con la que está relacionado el control.
    ''' </summary>
    Private _id_plantilla As Integer

    ''' <summary>
    ''' Llave a la plantilla con la que está relacionado el control.
    ''' </summary>
    Public Property ID_Plantilla() As Integer
        Get
            Return _id_plantilla
        End Get
        Set(ByVal Value As Integer)
            _id_plantilla = Value
        End Set
    End Property

    ''' <summary>
    ''' Campo Aplica a tablas con columnas variables. Envio de datos con el tipo de campo cuando genera las plantillas.
    ''' </summary>
    Private _tipocampo As String = String.Empty

    ''' <summary>
    ''' Campo Aplica a tablas con columnas variables. Envio de datos con el tipo de campo cuando genera las plantillas.
    ''' </summary>
    Public Property TipoCampo() As String
        Get
            Return _tipocampo.Trim
        End Get
        Set(ByVal Value As String)
            _tipocampo = Value
        End Set
    End Property

    ''' <summary>
    ''' Flag oculto Este flag permite hacer invisible o visible el control en el objeto.
    ''' </summary>
    Private _oculto As String = "N"

    ''' <summary>
    ''' Flag oculto Este flag permite hacer invisible o visible el control en el objeto.
    ''' </summary>
    Public Property Oculto() As String
        Get
            Return _oculto.Trim
        End Get
        Set(ByVal Value As String)
            _oculto = Mid(Value, 1, 2)
        End Set
    End Property

    ''' <summary>
    ''' Campo que indica si el campo actualiza o no la bandera de la tabla de objetos.
    ''' </summary>
    Private _actualizachecka As String = String.Empty

    ''' <summary>
    ''' Campo que indica si el campo actualiza o no la bandera de la tabla de objetos.
    ''' </summary>
    Public Property ActualizaChecka() As String
        Get
            Return _actualizachecka.Trim
        End Get
        Set(ByVal Value As String)
            _actualizachecka = Mid(Value, 1, 2)
        End Set
    End Property

    ''' <summary>
    ''' Flag Password, campo de tipo password, no guarda los datos por efectos de seguridad qué pudiera tener el usuario.
    ''' </summary>
    Private _password As String = String.Empty

    ''' <summary>
    ''' Flag Password, campo de tipo password, no guarda los datos por efectos de seguridad qué pudiera tener el usuario.
    ''' </summary>
    Public Property Password() As String
        Get
            Return _password.Trim
        End Get
        Set(ByVal Value As String)
            _password = Mid(Value, 1, 2)
        End Set
    End Property

    ''' <summary>
    ''' En caso de que el campo sea password este flag se actualizará con la llave de tabla BNG de la tabla que contiene el password.
    ''' </summary>
    Private _tablapassword As Integer

    ''' <summary>
    ''' En caso de que el campo sea password este flag se actualizará con la llave de tabla BNG de la tabla que contiene el password.
    ''' </summary>
    Public Property TablaPassword() As Integer
        Get
            Return _tablapassword
        End Get
        Set(ByVal Value As Integer)
            _tablapassword = Value
        End Set
    End Property

    ''' <summary>
    ''' Define el tamaño del componente Text Box.
    ''' </summary>
    Private _longitud As Integer = 50

    ''' <summary>
    ''' Define el tamaño del componente Text Box.
    ''' </summary>
    Public Property Longitud() As Integer
        Get
            Return _longitud
        End Get
        Set(ByVal Value As Integer)
            _longitud = Value
        End Set
    End Property

    ''' <summary>
    ''' Identifica tipo de validación de un campo: Alfabético , Caracteres alfabéticos, Numéricos , Caracteres numéricos, Fecha , Caracteres de fecha, Email , Caracteres de email, Vínculo, Nota.
    ''' </summary>
    Private _validacion As String = String.Empty

    ''' <summary>
    ''' Identifica tipo de validación de un campo: Alfabético , Caracteres alfabéticos, Numéricos , Caracteres numéricos, Fecha , Caracteres de fecha, Email , Caracteres de email, Vínculo, Nota.
    ''' </summary>
    Public Property Validacion() As String
        Get
            Return _validacion.Trim
        End Get
        Set(ByVal Value As String)
            _validacion = Value
        End Set
    End Property

    ''' <summary>
    ''' Llave de información llave de la tabla que almacena la información del dato contenido en la tabla de objetos.
    ''' </summary>
    Private _id_datos As Integer

    ''' <summary>
    ''' Llave de información llave de la tabla que almacena la información del dato contenido en la tabla de objetos.
    ''' </summary>
    Public Property ID_Datos() As Integer
        Get
            Return _id_datos
        End Get
        Set(ByVal Value As Integer)
            _id_datos = Value
        End Set
    End Property

    ''' <summary>
    ''' Nombre de columna donde se almacena el campo en los objetos.
    ''' </summary>
    Private _nombrecolumna As String = String.Empty

    ''' <summary>
    ''' Nombre de columna donde se almacena el campo en los objetos.
    ''' </summary>
    Public Property NombreColumna() As String
        Get
            Return _nombrecolumna.Trim
        End Get
        Set(ByVal Value As String)
            _nombrecolumna = Mid(Value, 1, 50)
        End Set
    End Property

    ''' <summary>
    ''' Dirección WSDL de directorio activo para ligar Controles contra Web Services C#
    ''' </summary>
    Private _webservice As String = String.Empty

    ''' <summary>
    ''' Dirección WSDL de directorio activo para ligar Controles contra Web Services C#
    ''' </summary>
    Public Property WebService() As String
        Get
            Return _webservice.Trim
        End Get
        Set(ByVal Value As String)
            _webservice = Value
        End Set
    End Property

    ''' <summary>
    ''' Diferente de vacío especifica que con la key, Esta propiedad guarda la llave del campo a partir del cual se va a validar la unicidad del registro.
    ''' </summary>
    Private _duplicado As String = "N"

    ''' <summary>
    ''' Diferente de vacío especifica que con la key, Esta propiedad guarda la llave del campo a partir del cual se va a validar la unicidad del registro.
    ''' </summary>
    Public Property Duplicado() As String
        Get
            Return _duplicado.Trim
        End Get
        Set(ByVal Value As String)
            _duplicado = Value
        End Set
    End Property

    ''' <summary>
    ''' Especifica si en caso de tratarse de un checklist o campo de relación, la información se almacena en la tabla de objetos o se crea una tabla relacionada.
    ''' </summary>
    Private _multiple As String = "N"

    ''' <summary>
    ''' Especifica si en caso de tratarse de un checklist o campo de relación, la información se almacena en la tabla de objetos o se crea una tabla relacionada.
    ''' </summary>
    Public Property Multiple() As String
        Get
            Return _multiple.Trim
        End Get
        Set(ByVal Value As String)
            _multiple = Value
        End Set
    End Property

    ''' <summary>
    ''' Esta propiedad guarda una formula ligada a las llaves referidas dentro de un objeto, permite especificar como se calcula el campo.
    ''' </summary>
    Private _formula As String = String.Empty

    ''' <summary>
    ''' Esta propiedad guarda una formula ligada a las llaves referidas dentro de un objeto, permite especificar como se calcula el campo.
    ''' </summary>
    Public Property Formula() As String
        Get
            Return _formula.Trim
        End Get
        Set(ByVal Value As String)
            _formula = Value
        End Set
    End Property

    ''' <summary>
    ''' Letras de la A – Z que hacen referencia a una llave en la tabla de contenido, esta propiedad permite especificar el orden logico del calculo.
    ''' </summary>
    Private _letra As String = String.Empty

    ''' <summary>
    ''' Letras de la A – Z que hacen referencia a una llave en la tabla de contenido, esta propiedad permite especificar el orden logico del calculo.
    ''' </summary>
    Public Property Letra() As String
        Get
            Return _letra.Trim
        End Get
        Set(ByVal Value As String)
            _letra = Value
        End Set
    End Property

    ''' <summary>
    ''' Define el orden de computo para las formulas internas del editor.
    ''' </summary>
    Private _ordencalculo As Integer = 0

    ''' <summary>
    ''' Define el orden de computo para las formulas internas del editor.
    ''' </summary>
    Public Property OrdenCalculo() As Integer
        Get
            Return _ordencalculo
        End Get
        Set(ByVal Value As Integer)
            _ordencalculo = Value
        End Set
    End Property

    ''' <summary>
    ''' Propiedad que especifica si un campo puede ser modificado o no por el usuario solo para vista
    ''' </summary>
    Private _sololectura As String = "N"

    ''' <summary>
    ''' Propiedad que especifica si un campo puede ser modificado o no por el usuario solo para vista
    ''' </summary>
    Public Property SoloLectura() As String
        Get
            Return _sololectura.Trim
        End Get
        Set(ByVal Value As String)
            _sololectura = Value
        End Set
    End Property

    ''' <summary>
    ''' Flag Multilinea – Este flag define si el comportamiento del control es multi línea.
    ''' </summary>
    Private _multilinea As Boolean = False

    ''' <summary>
    ''' Flag Multilinea – Este flag define si el comportamiento del control es multi línea.
    ''' </summary>
    Public Property Multilinea() As Boolean
        Get
            Return _multilinea
        End Get
        Set(ByVal Value As Boolean)
            _multilinea = Value
        End Set
    End Property

    ''' <summary>
    ''' Se utiliza de la mano de las relaciones en campos de relación, para especificar que razón tiene el campo.
    ''' </summary>
    Private _relacional As String = "N"

    ''' <summary>
    ''' Se utiliza de la mano de las relaciones en campos de relación, para especificar que razón tiene el campo.
    ''' </summary>
    Public Property Relacional() As String
        Get
            Return _relacional.Trim
        End Get
        Set(ByVal Value As String)
            _relacional = Value
        End Set
    End Property

    ''' <summary>
    ''' Campo original name con el que los usuarios identifican un componente.
    ''' </summary>
    Private _nombre As String = String.Empty

    ''' <summary>
    ''' Campo original name con el que los usuarios identifican un componente.
    ''' </summary>
    Public Property Nombre() As String
        Get
            Return _nombre.Trim
        End Get
        Set(ByVal Value As String)
            _nombre = Mid(Value, 1, 50)
        End Set
    End Property

    ''' <summary>
    ''' Documentación del control.
    ''' </summary>
    Private _documentacion As String = String.Empty

    ''' <summary>
    ''' Documentación del control.
    ''' </summary>
    Public Property Documentacion() As String
        Get
            Return _documentacion.Trim
        End Get
        Set(ByVal Value As String)
            _documentacion = Mid(Value, 1, 200)
        End Set
    End Property

    ''' <summary>
    ''' Realiza una validación especial para el control
    ''' </summary>
    Private _validacion_especial As String = String.Empty

    ''' <summary>
    ''' Realiza una validación especial para el control
    ''' </summary>
    Public Property ValidacionEspecial() As String
        Get
            Return _validacion_especial.Trim
        End Get
        Set(ByVal Value As String)
            _validacion_especial = Value
        End Set
    End Property

    ''' <summary>
    ''' Guarda la función especial definida para el control.
    ''' </summary>
    Private _funcion_especial As String = String.Empty

    ''' <summary>
    ''' Guarda la función especial definida para el control.
    ''' </summary>
    Public Property FuncionEspecial() As String
        Get
            Return _funcion_especial.Trim
        End Get
        Set(ByVal Value As String)
            _funcion_especial = Value
        End Set
    End Property

    ''' <summary>
    ''' Guarda el número de la función automática, cuando un control está ligado con una función automática.
    ''' </summary>
    Private _funcion_automatica As String = "N"

    ''' <summary>
    ''' Guarda el número de la función automática, cuando un control está ligado con una función automática.
    ''' </summary>
    Public Property FuncionAutomatica() As String
        Get
            Return _funcion_automatica.Trim
        End Get
        Set(ByVal Value As String)
            _funcion_automatica = Value
        End Set
    End Property

    ''' <summary>
    ''' Define el tipo de link:
    ''' 0 = No hay acción
    ''' 1 = Link a Cliente web
    ''' 3 = Es el link a un archivo (canon)
    ''' 4 = El Link es un archivo en Runtime.
    ''' </summary>
    Private _LinkToBook As Integer

    ''' <summary>
    ''' Define el tipo de link:
    ''' 0 = No hay acción
    ''' 1 = Link a Cliente web
    ''' 3 = Es el link a un archivo (canon)
    ''' 4 = El Link es un archivo en Runtime.
    ''' </summary>
    Public Property LinkToBook() As Integer
        Get
            Return _LinkToBook
        End Get
        Set(ByVal Value As Integer)
            _LinkToBook = Value
        End Set
    End Property

    ''' <summary>
    ''' Identificador de archivo a desplegar en la aplicación 3
    ''' </summary>
    Private _LinkaVista As Integer = 0

    ''' <summary>
    ''' Identificador de archivo a desplegar en la aplicación 3
    ''' </summary>
    Public Property LinkaVista() As Integer
        Get
            Return _LinkaVista
        End Get
        Set(ByVal Value As Integer)
            _LinkaVista = Value
        End Set
    End Property

    ''' <summary>
    ''' Almacena dentro de BNG la ubicación del archivo cuando el link corresponde a archivos
    ''' </summary>
    Private _defvalue As String = String.Empty

    ''' <summary>
    ''' Almacena dentro de BNG la ubicación del archivo cuando el link corresponde a archivos
    ''' </summary>
    Public Property DefValue() As String
        Get
            Return _defvalue.Trim
        End Get
        Set(ByVal Value As String)
            _defvalue = Value
        End Set
    End Property

    ''' <summary>
    ''' Almacena un valor booleano si fue True , el sistema considerará el localtimestamp como la hora local del equipo donde se genera el control
    ''' </summary>
    Private _hourType As Boolean = False

    ''' <summary>
    ''' Almacena un valor booleano si fue True , el sistema considerará el localtimestamp como la hora local del equipo donde se genera el control
    ''' </summary>
    Public Property HourType() As Boolean
        Get
            Return _hourType
        End Get
        Set(ByVal Value As Boolean)
            _hourType = Value
        End Set
    End Property

    ''' <summary>
    ''' Almacena el número de página donde está almacendo el control
    ''' </summary>
    Private _PAGEINDEX As Integer = 0

    ''' <summary>
    ''' Almacena el número de página donde está almacendo el control
    ''' </summary>
    <System.ComponentModel.Category("Design"), _
    System.ComponentModel.Description("Indicates the page number that contains the control.")> _
    Public Property PAGEINDEX() As Integer
        Get
            Return _PAGEINDEX
        End Get
        Set(ByVal Value As Integer)
            _PAGEINDEX = Value
        End Set
    End Property

    Private _FieldIsEmail As Integer = 0

    Public Property FieldIsEmail() As Integer
        Get
            Return _FieldIsEmail
        End Get
        Set(ByVal Value As Integer)
            _FieldIsEmail = Value
        End Set
    End Property

    ''' <summary>
    ''' Almacena la llave a la variable de ambiente definida para el control.
    ''' </summary>
    Private _environmentvariable As LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects.CLS_EnvironmentVariables.eVariable

    ''' <summary>
    ''' Almacena la llave a la variable de ambiente definida para el control.
    ''' </summary>
    Public Property EnvironmentVariable() As LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects.CLS_EnvironmentVariables.eVariable
        Get
            Return _environmentvariable
        End Get
        Set(ByVal Value As LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects.CLS_EnvironmentVariables.eVariable)
            _environmentvariable = Value
        End Set
    End Property

    ''' <summary>
    ''' Propiedad que almacena las especificaciones para el despliegue de una variable dentro de un texto
    ''' </summary>
    Private _displayFormat As String = String.Empty
    Public Property DisplayFormat As String
        Get
            Return _displayFormat
        End Get
        Set(value As String)
            _displayFormat = value
        End Set
    End Property

    ''' <summary>
    ''' Almacena los parámetros de entrada para el cálculo del control
    ''' </summary>
    Private _functionInParameters As String
    Public Property FunctionInParameters As String
        Get
            Return _functionInParameters
        End Get
        Set(value As String)
            _functionInParameters = value
        End Set
    End Property

    ''' <summary>
    ''' Almacena los parametros que entrega el control despues del cálculo
    ''' </summary>
    Private _functionOutParameters As String
    Public Property FunctionOutParameters As String
        Get
            Return _functionOutParameters
        End Get
        Set(value As String)
            _functionOutParameters = value
        End Set
    End Property

    ''' <summary>
    ''' Inserta un registro en la tabla de controles de eBook
    ''' </summary>
    Public Function Insert() As Integer
        Dim cmdText As String = String.Empty
        Dim cmdType As String = String.Empty
        Dim sResp As Integer = 0
        Dim newId As Object


        Try

            If isReservedName(Nombre.Trim) = False Then

                Dim tipo As String = Me.TipoCampo.Trim.ToUpper

                Select Case tipo
                    Case "DATETIME", "INTEGER", "DECIMAL", "STRING", "N", "D", "C"

                        Select Case Me.TipoCampo.Trim.ToUpper
                            Case "INTEGER", "N"
                                cmdType = "1"
                            Case "DECIMAL"
                                cmdType = "1"
                            Case "STRING", "C"
                                cmdType = "1"
                            Case Else
                                cmdType = "'N'"
                        End Select

                        cmdText = "INSERT INTO baseNG_ControlesEbook "
                        cmdText &= "(ID, descripcion, cmdtype, configuracion, obligatorio, posX, posY, idLinkaCapitulo, longitud, tabindex, width, nombreColumna, campo_padre, campo_filtro, idPlantilla, NombreCampoBNG, EsCampoLlaveBNG, tablaBNG, oculto, ActualizaChecka, duplicado, multiple, sololectura, esCampoBase, relacional, nombre, documentacion, validacionEspecial, funcionEspecial, funcionAutomatica, DefValue, HourType, PAGEINDEX, multilinea, FieldIsEmail, EnvironmentVariable, DisplayFormat, FunctionInParameters, FunctionOutParameters) VALUES (" & ID_Plantilla & ",'" & sqlEscape(_descripcion) & "'," & cmdType & "," & Configuracion & ",'" & Obligatorio & "'," & _
                            IIf(Location.X < 0, 0, Location.X) & "," & _
                            IIf(Location.Y < 0, 0, Location.Y) & "," & "0," & Longitud & "," & TabIndex & "," & _
                            IIf(Me.TipoCampo.Trim.ToUpper = "DATETIME" OrElse Me.TipoCampo.Trim.ToUpper = "DECIMAL" OrElse Me.TipoCampo.Trim.ToUpper = "STRING", Width, 112) & ",'" & sqlEscape(_nombrecolumna) & "','" & sqlEscape(_campo_padre) & "'," & _
                            "'" & sqlEscape(_campo_filtro) & "'," & ID_Plantilla & ",'" & sqlEscape(_nombre_campo_bng) & "','" & _es_campo_llave_bng & "'," & Tabla_BNG & ",'" & _oculto & "','" & _actualizachecka & "'," & _
                            "'" & sqlEscape(_duplicado) & "','" & sqlEscape(Multiple) & "','" & sqlEscape(SoloLectura) & "','" & sqlEscape(_esCampoBase) & "','" & sqlEscape(_relacional) & "','" & sqlEscape(_nombre) & "'," & _
                            "'" & sqlEscape(_documentacion) & "','" & sqlEscape(_validacion_especial) & "','" & sqlEscape(_funcion_especial) & "','" & sqlEscape(_funcion_automatica) & "','" & sqlEscape(_defvalue) & "'," & IIf(HourType, 1, 0) & "," & PAGEINDEX & "," & IIf(Multilinea, "1", "'N'") & "," & FieldIsEmail & "," & sqlEscape(EnvironmentVariable) & ",'" & sqlEscape(DisplayFormat) & "','" & sqlEscape(FunctionInParameters) & "','" & sqlEscape(FunctionOutParameters) & "')"

                        cmdText = cmdText & "; SELECT SCOPE_IDENTITY()"

                    Case "DATAFIELD"
                        cmdText = "INSERT INTO baseNG_ControlesEbook "
                        cmdText &= "(ID, descripcion, configuracion, obligatorio, posX, posY, idLinkaCapitulo, tabindex, nombreColumna, campo_padre, campo_filtro, idPlantilla, NombreCampoBNG, EsCampoLlaveBNG, tablaBNG, password, oculto, ActualizaChecka, TablaPassword, webservice, duplicado, sololectura, esCampoBase, relacional, nombre, documentacion, validacionEspecial, funcionEspecial, funcionAutomatica, DefValue, PAGEINDEX, EnvironmentVariable, DisplayFormat, FunctionInParameters, FunctionOutParameters) VALUES (" & ID_Plantilla & ",'" & sqlEscape(_descripcion) & "'," & Configuracion & ",'" & Obligatorio & "'," & _
                            IIf(Location.X < 0, 0, Location.X) & "," & _
                            IIf(Location.Y < 0, 0, Location.Y) & "," & "0," & TabIndex & "," & _
                            "'" & sqlEscape(_nombrecolumna) & "','" & sqlEscape(_campo_padre) & "','" & sqlEscape(_campo_filtro) & "'," & ID_Plantilla & ",'" & sqlEscape(_nombre_campo_bng) & "','" & sqlEscape(_es_campo_llave_bng) & "'," & Tabla_BNG & ",'" & sqlEscape(_password) & "','" & sqlEscape(_oculto) & "','" & sqlEscape(_actualizachecka) & "'," & TablaPassword & ",'" & sqlEscape(_webservice) & "','" & sqlEscape(_duplicado) & "','" & sqlEscape(_sololectura) & "','" & sqlEscape(_esCampoBase) & "','" & sqlEscape(_relacional) & "'," & _
                            "'" & sqlEscape(_nombre) & "','" & sqlEscape(_documentacion) & "','" & sqlEscape(_validacion_especial) & "','" & sqlEscape(_funcion_especial) & "'," & _
                            "'" & sqlEscape(_funcion_automatica) & "','" & sqlEscape(_defvalue) & "'," & PAGEINDEX & "," & EnvironmentVariable & ",'" & sqlEscape(DisplayFormat) & "','" & sqlEscape(FunctionInParameters) & "','" & sqlEscape(FunctionOutParameters) & "')"
                        cmdText = cmdText & "; SELECT SCOPE_IDENTITY()"
                    Case "FORMULAE"
                        If _letra.Trim <> String.Empty AndAlso Char.IsLetter(_letra(0)) Then
                            cmdText = "INSERT INTO baseNG_ControlesEbook "
                            cmdText &= "(ID, descripcion, obligatorio, configuracion, posX, posY, idLinkaCapitulo, tabindex, width, nombreColumna, validacion, campo_padre, campo_filtro, idPlantilla, NombreCampoBNG, EsCampoLlaveBNG, tablaBNG, oculto, ActualizaChecka, formula, letra, OrdenCalculo, duplicado, sololectura, esCampoBase, relacional, nombre, documentacion, validacionEspecial, funcionEspecial, funcionAutomatica, LinkToBook, LinkaVista, DefValue, PAGEINDEX, EnvironmentVariable, DisplayFormat, FunctionInParameters, FunctionOutParameters) VALUES (" & ID_Plantilla & ",'" & sqlEscape(_descripcion) & "','" & Obligatorio & "'," & Configuracion & "," & _
                                IIf(Location.X < 0, 0, Location.X) & "," & _
                                IIf(Location.Y < 0, 0, Location.Y) & ",0," & TabIndex & "," & Width & ",'" & sqlEscape(_nombrecolumna) & "','" & sqlEscape(_validacion) & "','" & sqlEscape(_campo_padre) & "','" & sqlEscape(_campo_filtro) & "'," & ID_Plantilla & ",'" & sqlEscape(_nombre_campo_bng) & "','" & sqlEscape(_es_campo_llave_bng) & "'," & Tabla_BNG & ",'" & _oculto & "','" & _actualizachecka & "','" & sqlEscape(_formula) & "'," & _
                                "'" & sqlEscape(_letra) & "'," & OrdenCalculo & ",'" & sqlEscape(_duplicado) & "','" & sqlEscape(_sololectura) & "','" & sqlEscape(_esCampoBase) & "','" & sqlEscape(_relacional) & "','" & sqlEscape(_nombre) & "'," & _
                                "'" & sqlEscape(_documentacion) & "','" & sqlEscape(_validacion_especial) & "','" & sqlEscape(_funcion_especial) & "','" & sqlEscape(_funcion_automatica) & "'," & LinkToBook & "," & LinkaVista & ",'" & sqlEscape(_defvalue) & "'," & PAGEINDEX & "," & EnvironmentVariable & ",'" & sqlEscape(DisplayFormat) & "','" & sqlEscape(FunctionInParameters) & "','" & sqlEscape(FunctionOutParameters) & "')"
                            cmdText = cmdText & "; SELECT SCOPE_IDENTITY()"
                        Else
                            MessageBox.Show("13b306f3-419d-4fe2-8cae-6eba123fdf35FormulasForElement5add8470" & _descripcion & "c43d5eb7-1028-4a16-8bc4-d8d399d2a07a", "1f43506e-a1f3-4227-a538-0d3f31f7c4f3Attention84f09971-f6f4-488f-a087-0b24fcaaa642", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                End Select


                If cmdText.Trim <> String.Empty Then

                    newId = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteScalar(cmdText, LORVAVEX.PROCNASA.[GLOBAL].CONFIG.CONN_STRING_BOOK)

                    If newId IsNot Nothing AndAlso Not IsDBNull(newId) Then
                        sResp = CInt(newId)
                    End If
                End If
            Else
                MessageBox.Show(String.Format("e45b3400-1132-4944-9a1a-83b70d690381FieldThe field with name5add8470{0}c43d5eb7-1028-4a16-8bc4-d8d399d2a07ais already existing on the system, try with other name.", _descripcion), "1f43506e-a1f3-4227-a538-0d3f31f7c4f3Attention84f09971-f6f4-488f-a087-0b24fcaaa642", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            Return sResp
        Catch ex As Exception
            MessageBox.Show(String.Format("5beeea6e-f31e-42c1-8e3d-45c671b0cfdcError in your function {0}{1}", ex.TargetSite.Name, ex.Message), "af946511-d62b-4646-af73-169677e5b264Impossible to insert to DB", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Actualización de objetos en la tabla de controles.
    ''' </summary>
    Public Function Update_() As Integer
        Dim cmdText As String = String.Empty
        Dim sResp As Integer = 0

        Try
            Dim tipo As String = Me.TipoCampo.Trim.ToUpper

            Select Case tipo
                Case "DATETIME", "INTEGER", "DECIMAL", "STRING"

                    cmdText = "UPDATE baseNG_ControlesEbook SET descripcion = '" & sqlEscape(_descripcion) & "', posX = " & _
                                                                           IIf(Location.X < 0, 0, Location.X) & ", posY = " & _
                                                                           IIf(Location.Y < 0, 0, Location.Y) & ", longitud = " & Longitud & _
                                                                           ", obligatorio = '" & Obligatorio & _
                                                                           "', configuracion = " & Configuracion & _
                                                                           ", tabindex = " & TabIndex & _
                                                                           ", width = " & Width & _
                                                                           ", campo_padre = '" & sqlEscape(Campo_Padre) & _
                                                                           "', campo_filtro = '" & sqlEscape(Campo_Filtro) & _
                                                                           "', NombreCampoBNG = '" & sqlEscape(Nombre_Campo_BNG) & _
                                                                           "', EsCampoLlaveBNG = '" & Es_Campo_Llave_BNG & _
                                                                           "', tablaBNG = '" & Tabla_BNG & _
                                                                           "', oculto = '" & Oculto & "'," & _
                                                                           " ActualizaChecka = '" & _actualizachecka & "'," & _
                                                                           " sololectura = '" & sqlEscape(SoloLectura) & _
                                                                           "', duplicado = '" & sqlEscape(Duplicado) & _
                                                                           "', multiple = '" & sqlEscape(Multiple) & _
                                                                           "', esCampoBase = '" & sqlEscape(esCampoBase) & _
                                                                           "', relacional = '" & sqlEscape(Relacional) & _
                                                                           "', documentacion = '" & sqlEscape(Documentacion) & _
                                                                           "', validacionEspecial = '" & sqlEscape(ValidacionEspecial) & _
                                                                           "', funcionEspecial = '" & sqlEscape(FuncionEspecial) & _
                                                                           "', funcionAutomatica = '" & sqlEscape(FuncionAutomatica) & _
                                                                           "', DefValue = '" & sqlEscape(DefValue.Trim) & _
                                                                           "', HourType = " & IIf(HourType, 1, 0) & _
                                                                           ", PAGEINDEX = " & PAGEINDEX & _
                                                                           ", multilinea = " & IIf(Multilinea, "1", "'N'") & _
                                                                           ", FieldIsEmail = " & FieldIsEmail & _
                                                                           ", EnvironmentVariable = " & EnvironmentVariable & _
                                                                           ", DisplayFormat = '" & sqlEscape(DisplayFormat) & _
                                                                           "', FunctionInParameters = '" & sqlEscape(FunctionInParameters) & _
                                                                           "', FunctionOutParameters = '" & sqlEscape(FunctionOutParameters) & _
                                                                           "' WHERE composite_ID = " & ID_Datos & " AND configuracion = 2" & "; "
                    cmdText &= "UPDATE baseNG_ControlesEbookPlantilla SET descripcion = '" & sqlEscape(_descripcion) & _
                                                                           "', longitud = " & Longitud & _
                                                                           ", configuracion = " & Configuracion & _
                                                                           ", campo_padre = '" & sqlEscape(Campo_Padre) & _
                                                                           "', campo_filtro = '" & sqlEscape(Campo_Filtro) & _
                                                                           "', NombreCampoBNG = '" & sqlEscape(Nombre_Campo_BNG) & _
                                                                           "', EsCampoLlaveBNG = '" & Es_Campo_Llave_BNG & _
                                                                           "', tablaBNG = '" & Tabla_BNG & _
                                                                           "', duplicado = '" & sqlEscape(Duplicado) & _
                                                                           "', multiple = '" & sqlEscape(Multiple) & _
                                                                           "', relacional = '" & sqlEscape(Relacional) & _
                                                                           "', documentacion = '" & sqlEscape(Documentacion) & _
                                                                           "', validacionEspecial = '" & sqlEscape(ValidacionEspecial) & _
                                                                           "', funcionEspecial = '" & sqlEscape(FuncionEspecial) & _
                                                                           "', funcionAutomatica = '" & sqlEscape(FuncionAutomatica) & _
                                                                           "', HourType = " & IIf(HourType, 1, 0) & _
                                                                           ", multilinea = " & IIf(Multilinea, "1", "'N'") & _
                                                                           ", FieldIsEmail = " & FieldIsEmail & _
                                                                           ", FunctionInParameters = '" & sqlEscape(FunctionInParameters) & "'" & _
                                                                           ", FunctionOutParameters = '" & sqlEscape(FunctionOutParameters) & "'" & _
                                                                           " WHERE nombre = '" & sqlEscape(Nombre.Trim) & _
                                                                           "' AND composite_ID = " & ID_Datos & " AND configuracion = 2" & "; "

                Case "DATAFIELD"
                    cmdText = "UPDATE baseNG_ControlesEbook SET descripcion = '" & sqlEscape(Descripcion) & "', posX = " & _
                                                                           IIf(Location.X < 0, 0, Location.X) & ", posY = " & _
                                                                           IIf(Location.Y < 0, 0, Location.Y) & ", obligatorio = '" & Obligatorio & _
                                                                           "', configuracion = " & Configuracion & _
                                                                           ", tabindex = " & TabIndex & _
                                                                           ", campo_padre = '" & sqlEscape(Campo_Padre) & _
                                                                           "', campo_filtro = '" & sqlEscape(Campo_Filtro) & _
                                                                           "', NombreCampoBNG = '" & sqlEscape(Nombre_Campo_BNG) & _
                                                                           "', EsCampoLlaveBNG = '" & Es_Campo_Llave_BNG & _
                                                                           "', tablaBNG = '" & Tabla_BNG & _
                                                                           "', oculto = '" & Oculto & "'," & _
                                                                           " ActualizaChecka = '" & _actualizachecka & "'," & _
                                                                           " sololectura = '" & sqlEscape(SoloLectura) & _
                                                                           "', password = '" & sqlEscape(Password) & _
                                                                           "', tablapassword = " & TablaPassword & _
                                                                           ", webservice = '" & sqlEscape(WebService.Trim) & _
                                                                           "', duplicado = '" & sqlEscape(Duplicado) & _
                                                                           "', esCampoBase = '" & sqlEscape(esCampoBase) & _
                                                                           "', relacional = '" & sqlEscape(Relacional) & _
                                                                           "', documentacion = '" & sqlEscape(Documentacion) & _
                                                                           "', DefValue = '" & sqlEscape(DefValue) & _
                                                                           "', validacionEspecial = '" & sqlEscape(ValidacionEspecial) & _
                                                                           "', funcionEspecial = '" & sqlEscape(FuncionEspecial) & _
                                                                           "', funcionAutomatica = '" & sqlEscape(FuncionAutomatica) & _
                                                                           "', PAGEINDEX = " & PAGEINDEX & _
                                                                           ", EnvironmentVariable = " & EnvironmentVariable & _
                                                                           ", DisplayFormat = '" & sqlEscape(DisplayFormat) & _
                                                                           "', FunctionInParameters = '" & sqlEscape(FunctionInParameters) & _
                                                                           "', FunctionOutParameters = '" & sqlEscape(FunctionOutParameters) & _
                                                                           "' WHERE composite_ID = " & ID_Datos & " AND configuracion = 2" & "; "
                    cmdText = cmdText & "UPDATE baseNG_ControlesEbookPlantilla SET descripcion = '" & sqlEscape(Descripcion) & _
                                                                           "', configuracion = " & Configuracion & _
                                                                           ", campo_padre = '" & sqlEscape(Campo_Padre) & _
                                                                           "', campo_filtro = '" & sqlEscape(Campo_Filtro) & _
                                                                           "', NombreCampoBNG = '" & sqlEscape(Nombre_Campo_BNG) & _
                                                                           "', EsCampoLlaveBNG = '" & Es_Campo_Llave_BNG & _
                                                                           "', tablaBNG = '" & Tabla_BNG & _
                                                                           "', password = '" & sqlEscape(Password) & _
                                                                           "', tablapassword = " & TablaPassword & _
                                                                           ", webservice = '" & sqlEscape(WebService.Trim) & _
                                                                           "', duplicado = '" & sqlEscape(Duplicado) & _
                                                                           "', relacional = '" & sqlEscape(Relacional) & _
                                                                           "', documentacion = '" & sqlEscape(Documentacion) & _
                                                                           "', validacionEspecial = '" & sqlEscape(ValidacionEspecial) & _
                                                                           "', funcionEspecial = '" & sqlEscape(FuncionEspecial) & _
                                                                           "', funcionAutomatica = '" & sqlEscape(FuncionAutomatica) & _
                                                                           "', FunctionInParameters = '" & sqlEscape(FunctionInParameters) & _
                                                                           "', FunctionOutParameters = '" & sqlEscape(FunctionOutParameters) & _
                                                                           "' WHERE nombre = '" & sqlEscape(Nombre.Trim) & _
                                                                           "' AND composite_ID = " & ID_Datos & " AND configuracion = 2; "
                Case "FORMULAE"
                    cmdText = "UPDATE baseNG_ControlesEbook SET descripcion = '" & sqlEscape(Descripcion) & "', posX = " & _
                                                                           IIf(Location.X < 0, 0, Location.X) & ", posY = " & _
                                                                           IIf(Location.Y < 0, 0, Location.Y) & ", obligatorio = '" & Obligatorio & _
                                                                           "', configuracion = " & Configuracion & _
                                                                           ", tabindex = " & TabIndex & _
                                                                           ", validacion = '" & sqlEscape(Validacion) & _
                                                                           "', campo_padre = '" & sqlEscape(Campo_Padre) & _
                                                                           "', campo_filtro = '" & sqlEscape(Campo_Filtro) & _
                                                                           "', NombreCampoBNG = '" & sqlEscape(Nombre_Campo_BNG) & _
                                                                           "', EsCampoLlaveBNG = '" & Es_Campo_Llave_BNG & _
                                                                           "', tablaBNG = '" & Tabla_BNG & _
                                                                           "', oculto = '" & Oculto & "'," & _
                                                                           " ActualizaChecka = '" & _actualizachecka & "'," & _
                                                                           " duplicado = '" & sqlEscape(Duplicado) & _
                                                                           "', sololectura = '" & sqlEscape(SoloLectura) & _
                                                                           "', formula = '" & sqlEscape(Formula) & _
                                                                           "', OrdenCalculo = " & OrdenCalculo & _
                                                                           ", esCampoBase = '" & sqlEscape(esCampoBase) & _
                                                                           "', relacional = '" & sqlEscape(Relacional) & _
                                                                           "', documentacion = '" & sqlEscape(Documentacion) & _
                                                                           "', validacionEspecial = '" & sqlEscape(ValidacionEspecial) & _
                                                                           "', funcionEspecial = '" & sqlEscape(FuncionEspecial) & _
                                                                           "', funcionAutomatica = '" & sqlEscape(FuncionAutomatica) & _
                                                                           "', LinkToBook = " & LinkToBook & _
                                                                           ", LinkaVista = " & LinkaVista & _
                                                                           ", DefValue = '" & sqlEscape(DefValue.Trim) & _
                                                                           "', PAGEINDEX = " & PAGEINDEX & _
                                                                           ", EnvironmentVariable = " & EnvironmentVariable & _
                                                                           ", DisplayFormat = '" & sqlEscape(DisplayFormat) & _
                                                                           "', FunctionInParameters = '" & sqlEscape(FunctionInParameters) & _
                                                                           "', FunctionOutParameters = '" & sqlEscape(FunctionOutParameters) & _
                                                                           "', width = " & Width & _
                                                                           " WHERE composite_ID = " & ID_Datos & " AND configuracion = 2" & "; "
                    cmdText = cmdText & "UPDATE baseNG_ControlesEbookPlantilla SET descripcion = '" & sqlEscape(Descripcion) & _
                                                                           "', configuracion = " & Configuracion & _
                                                                           ", validacion = '" & sqlEscape(Validacion) & _
                                                                           "', campo_padre = '" & sqlEscape(Campo_Padre) & _
                                                                           "', campo_filtro = '" & sqlEscape(Campo_Filtro) & _
                                                                           "', NombreCampoBNG = '" & sqlEscape(Nombre_Campo_BNG) & _
                                                                           "', EsCampoLlaveBNG = '" & Es_Campo_Llave_BNG & _
                                                                           "', tablaBNG = '" & Tabla_BNG & _
                                                                           "', formula = '" & sqlEscape(Formula) & _
                                                                           "', OrdenCalculo = " & OrdenCalculo & _
                                                                           ", relacional = '" & sqlEscape(Relacional) & _
                                                                           "', duplicado = '" & sqlEscape(Duplicado) & _
                                                                           "', documentacion = '" & sqlEscape(Documentacion) & _
                                                                           "', validacionEspecial = '" & sqlEscape(ValidacionEspecial) & _
                                                                           "', funcionEspecial = '" & sqlEscape(FuncionEspecial) & _
                                                                           "', funcionAutomatica = '" & sqlEscape(FuncionAutomatica) & _
                                                                           "', LinkToBook = " & LinkToBook & _
                                                                           ", LinkaVista = " & LinkaVista & _
                                                                           ", FunctionInParameters = '" & sqlEscape(FunctionInParameters) & _
                                                                           "', FunctionOutParameters = '" & sqlEscape(FunctionOutParameters) & _
                                                                           "', width = " & Width & _
                                                                           " WHERE nombre = '" & sqlEscape(Nombre.Trim) & _
                                                                           "' AND composite_ID = " & ID_Datos & " AND configuracion = 2; "

            End Select


            If cmdText.Trim <> String.Empty Then
                sResp = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(cmdText, LORVAVEX.PROCNASA.[GLOBAL].CONFIG.CONN_STRING_BOOK)
            End If

            Return sResp
        Catch ex As Exception
            MessageBox.Show(String.Format("f42aa6a7-bb91-4658-a113-299ffc6ef172Failed to update control on DB{0}", ex.Message))
        End Try
    End Function

End Class
End Namespace

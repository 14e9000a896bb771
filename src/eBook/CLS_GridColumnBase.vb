' Holds the settings of one template field on a grid text column and writes them to the
' TPLANTILLACAMPOS table through SQL text built from those settings. Callers fill the properties
' and then call Insert_ to add a row and get back its new identity. Alternatively they set
' ID_Datos and call Update_, which rewrites that row and copies the shared settings to every other
' row with the same Nombre whose RELACIONAL is '1'. Both methods choose their statements from
' TipoCampo: the text group (TEXTO, CHOICE, LOOKUP, LINK), CHECK or FN, and any other value writes
' nothing. Errors end in a message box and a result of 0.
Imports System.Windows.Forms
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects

Namespace eBook
    ''' <summary>
    ''' As a DataGridTextBoxColumn it inherits Width, and Insert_ and Update_ read that inherited
    ''' Width as the ANCHO value for the text group of field types.
    ''' </summary>
    Public Class CLS_GridColumnBase
        Inherits DataGridTextBoxColumn

#Region "DEFINICIONES"

        ''' <summary>
        ''' The backing fields hold raw values. Most String properties trim on read but store their
        ''' value untouched; the exceptions are Obligatorio, DisplayFormat, FunctionInParameters and
        ''' FunctionOutParameters. Insert_ mostly reads these fields directly, while Update_ mostly
        ''' reads the properties. So a Descripcion of " Total " reaches sqlEscape as " Total " on
        ''' insert but as "Total" on update.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _ID As Integer
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _Descripcion As String = String.Empty
        ''' <summary>
        ''' Obligatorio, Es_Campo_Llave_BNG, Oculto, Multiple, SoloLectura, Relacional,
        ''' ActualizaCheca and FuncionAutomatica are kept as strings that start as "0". They are
        ''' always written inside quotes, not as numbers.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _Obligatorio As String = "0"
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _Configuracion As Integer
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _Campo_Padre As String = String.Empty
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _Campo_Filtro As String = String.Empty
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _Tabla_BNG As Integer
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _Nombre_Campo_BNG As String = String.Empty
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _Es_Campo_Llave_BNG As String = "0"
        ''' <summary>
        ''' Insert_ writes this value to ID_PLANTILLA, and the FN branch also uses it to limit its
        ''' duplicate-name check to that template.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _ID_Plantilla As Integer
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _TipoCampo As String = String.Empty
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _Oculto As String = "0"
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _Password As String = String.Empty
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _TablaPassword As Integer
        ''' <summary>
        ''' Starts at 50, so a text-group field inserted without setting Longitud stores LONGITUD
        ''' 50. The CHECK and FN branches never write LONGITUD, either on insert or on update.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _Longitud As Integer = 50
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _Validacion As String = String.Empty
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _TabIndex As Integer
        ''' <summary>
        ''' Row key for Update_: the first statement of each branch targets the row whose ID_DATOS
        ''' equals this value, and the second statement excludes it. Insert_ does not set this field
        ''' from the identity it returns.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _ID_Datos As Integer
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _NombreColumna As String = String.Empty
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _WebService As String = String.Empty
        ''' <summary>
        ''' Starts as the four-character string "0000" and is written quoted in every branch of both
        ''' methods, including the copies to relational rows.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _Duplicado As String = "0000"
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _Multiple As String = "0"
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _Formula As String = String.Empty
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _Letra As String = String.Empty
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _OrdenCalculo As Integer = 0
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _SoloLectura As String = "0"
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _Relacional As String = "0"
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _Nombre As String = String.Empty
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _Documentacion As String = String.Empty
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _ValidacionEspecial As String = String.Empty
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _FuncionEspecial As String = String.Empty
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _FuncionAutomatica As String = "0"
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _LinkaVista As Integer = 0
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _DefValue As String = String.Empty
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _Totalizable As Boolean = False
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _HourType As Boolean = False
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _ActualizaCheca As String = "0"
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _LinkToBook As Integer
        ''' <summary>
        ''' Always written as a number. Most branches concatenate the enum, which Visual Basic turns
        ''' into its underlying integer text, and CHECK converts it with CInt first. Only the
        ''' statements that target the field's own row write it, so relational copies keep theirs.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _EnvironmentVariable As CLS_EnvironmentVariables.eVariable
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _DisplayFormat As String = String.Empty
        ''' <summary>
        ''' Has no initializer, so both parameter fields start as Nothing, and their properties
        ''' return Nothing until set because they do not trim.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _FunctionInParameters As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _FunctionOutParameters As String
        <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _IsCheckBoxField As Boolean

        Public Property ID As Integer
            Get
                Return _ID
            End Get
            Set(value As Integer)
                _ID = value
            End Set
        End Property

        ''' <summary>
        ''' Like the other trimming getters, this calls Trim on the stored value. Setting it to
        ''' Nothing therefore makes every later read, including those inside Update_, throw a
        ''' NullReferenceException.
        ''' </summary>
        Public Property Descripcion As String
            Get
                Return _Descripcion.Trim()
            End Get
            Set(value As String)
                _Descripcion = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the stored text without trimming. OBLIGATORIO is written only for the field's
        ''' own row and is never copied to relational rows.
        ''' </summary>
        Public Property Obligatorio As String
            Get
                Return _Obligatorio
            End Get
            Set(value As String)
                _Obligatorio = value
            End Set
        End Property

        Public Property Configuracion As Integer
            Get
                Return _Configuracion
            End Get
            Set(value As Integer)
                _Configuracion = value
            End Set
        End Property

        Public Property Campo_Padre As String
            Get
                Return _Campo_Padre.Trim()
            End Get
            Set(value As String)
                _Campo_Padre = value
            End Set
        End Property

        Public Property Campo_Filtro As String
            Get
                Return _Campo_Filtro.Trim()
            End Get
            Set(value As String)
                _Campo_Filtro = value
            End Set
        End Property

        Public Property Tabla_BNG As Integer
            Get
                Return _Tabla_BNG
            End Get
            Set(value As Integer)
                _Tabla_BNG = value
            End Set
        End Property

        Public Property Nombre_Campo_BNG As String
            Get
                Return _Nombre_Campo_BNG.Trim()
            End Get
            Set(value As String)
                _Nombre_Campo_BNG = value
            End Set
        End Property

        Public Property Es_Campo_Llave_BNG As String
            Get
                Return _Es_Campo_Llave_BNG.Trim()
            End Get
            Set(value As String)
                _Es_Campo_Llave_BNG = value
            End Set
        End Property

        Public Property ID_Plantilla As Integer
            Get
                Return _ID_Plantilla
            End Get
            Set(value As Integer)
                _ID_Plantilla = value
            End Set
        End Property

        ''' <summary>
        ''' Chooses the SQL branch in Insert_ and Update_ after Trim and ToUpper, so " texto " and
        ''' "TEXTO" behave alike. Values outside TEXTO, CHOICE, LOOKUP, LINK, CHECK and FN build no
        ''' statement, and the method returns 0. Update_ never writes TIPO, so changing this after
        ''' insert leaves the stored type as it was.
        ''' </summary>
        Public Property TipoCampo As String
            Get
                Return _TipoCampo.Trim()
            End Get
            Set(value As String)
                _TipoCampo = value
            End Set
        End Property

        Public Property Oculto As String
            Get
                Return _Oculto.Trim()
            End Get
            Set(value As String)
                _Oculto = value
            End Set
        End Property

        Public Property ActualizaCheca As String
            Get
                Return _ActualizaCheca.Trim()
            End Get
            Set(value As String)
                _ActualizaCheca = value
            End Set
        End Property

        ''' <summary>
        ''' Written to PASSWORD only by the CHECK branches, which also copy it, with TablaPassword,
        ''' to relational rows of the same name.
        ''' </summary>
        Public Property Password As String
            Get
                Return _Password.Trim()
            End Get
            Set(value As String)
                _Password = value
            End Set
        End Property

        ''' <summary>
        ''' Goes unquoted into TABLAPASSWORD, and only in the CHECK branches.
        ''' </summary>
        Public Property TablaPassword As Integer
            Get
                Return _TablaPassword
            End Get
            Set(value As Integer)
                _TablaPassword = value
            End Set
        End Property

        ''' <summary>
        ''' Written to LONGITUD only by the text group, both to the row itself and to its relational
        ''' copies.
        ''' </summary>
        Public Property Longitud As Integer
            Get
                Return _Longitud
            End Get
            Set(value As Integer)
                _Longitud = value
            End Set
        End Property

        ''' <summary>
        ''' Written to VALIDACION only by the FN branches; inserts of other types leave that column
        ''' unset.
        ''' </summary>
        Public Property Validacion As String
            Get
                Return _Validacion.Trim()
            End Get
            Set(value As String)
                _Validacion = value
            End Set
        End Property

        ''' <summary>
        ''' Written to TABINDEX for the row itself in every branch of both methods, but never copied
        ''' to relational rows.
        ''' </summary>
        Public Property TabIndex As Integer
            Get
                Return _TabIndex
            End Get
            Set(value As Integer)
                _TabIndex = value
            End Set
        End Property

        Public Property ID_Datos As Integer
            Get
                Return _ID_Datos
            End Get
            Set(value As Integer)
                _ID_Datos = value
            End Set
        End Property

        ''' <summary>
        ''' Written to NOMBRECOLUMNA only by Insert_; Update_ leaves the stored column name
        ''' unchanged.
        ''' </summary>
        Public Property NombreColumna As String
            Get
                Return _NombreColumna.Trim()
            End Get
            Set(value As String)
                _NombreColumna = value
            End Set
        End Property

        ''' <summary>
        ''' Stored in the WS column, and only by the CHECK branches. Update_ trims it in the getter
        ''' and again at the call, which gives the same result as trimming once.
        ''' </summary>
        Public Property WebService As String
            Get
                Return _WebService.Trim()
            End Get
            Set(value As String)
                _WebService = value
            End Set
        End Property

        Public Property Duplicado As String
            Get
                Return _Duplicado.Trim()
            End Get
            Set(value As String)
                _Duplicado = value
            End Set
        End Property

        ''' <summary>
        ''' Written to MULTIPLE only by the text group; CHECK and FN neither insert nor update it.
        ''' </summary>
        Public Property Multiple As String
            Get
                Return _Multiple.Trim()
            End Get
            Set(value As String)
                _Multiple = value
            End Set
        End Property

        ''' <summary>
        ''' Written only by the FN branches, together with ORDEN_CALCULO, both to the row and to its
        ''' relational copies.
        ''' </summary>
        Public Property Formula As String
            Get
                Return _Formula.Trim()
            End Get
            Set(value As String)
                _Formula = value
            End Set
        End Property

        ''' <summary>
        ''' Checked only in Insert_, where the FN insert needs a non-blank value whose first stored
        ''' character is a letter. Update_ neither checks nor writes LETRA, so the letter set at
        ''' insert stays.
        ''' </summary>
        Public Property Letra As String
            Get
                Return _Letra.Trim()
            End Get
            Set(value As String)
                _Letra = value
            End Set
        End Property

        Public Property OrdenCalculo As Integer
            Get
                Return _OrdenCalculo
            End Get
            Set(value As Integer)
                _OrdenCalculo = value
            End Set
        End Property

        Public Property SoloLectura As String
            Get
                Return _SoloLectura.Trim()
            End Get
            Set(value As String)
                _SoloLectura = value
            End Set
        End Property

        ''' <summary>
        ''' Rows whose RELACIONAL is the text '1' receive the second statement of Update_. This
        ''' property's own value is also written, so setting it to "1" makes this row a target when
        ''' another row of the same name is updated.
        ''' </summary>
        Public Property Relacional As String
            Get
                Return _Relacional.Trim()
            End Get
            Set(value As String)
                _Relacional = value
            End Set
        End Property

        ''' <summary>
        ''' The trimmed value is checked by isReservedName before any insert and keys the FN
        ''' duplicate check within the template. In Update_ it selects which relational rows receive
        ''' the copied settings. Update_ does not write NOMBRE itself.
        ''' </summary>
        Public Property Nombre As String
            Get
                Return _Nombre.Trim()
            End Get
            Set(value As String)
                _Nombre = value
            End Set
        End Property

        Public Property Documentacion As String
            Get
                Return _Documentacion.Trim()
            End Get
            Set(value As String)
                _Documentacion = value
            End Set
        End Property

        Public Property ValidacionEspecial As String
            Get
                Return _ValidacionEspecial.Trim()
            End Get
            Set(value As String)
                _ValidacionEspecial = value
            End Set
        End Property

        Public Property FuncionEspecial As String
            Get
                Return _FuncionEspecial.Trim()
            End Get
            Set(value As String)
                _FuncionEspecial = value
            End Set
        End Property

        Public Property FuncionAutomatica As String
            Get
                Return _FuncionAutomatica.Trim()
            End Get
            Set(value As String)
                _FuncionAutomatica = value
            End Set
        End Property

        ''' <summary>
        ''' Written only by FN, on insert and to the row itself on update. Unlike LinkaVista, it is
        ''' not copied to relational rows.
        ''' </summary>
        Public Property LinkToBook As Integer
            Get
                Return _LinkToBook
            End Get
            Set(value As Integer)
                _LinkToBook = value
            End Set
        End Property

        ''' <summary>
        ''' Stored in the LINKTOVIEW column by the FN branches, including the copy to relational
        ''' rows.
        ''' </summary>
        Public Property LinkaVista As Integer
            Get
                Return _LinkaVista
            End Get
            Set(value As Integer)
                _LinkaVista = value
            End Set
        End Property

        ''' <summary>
        ''' Written to DEFVALUE for the row itself in every branch and never to relational copies.
        ''' Update_ trims it twice, which has the same effect as once.
        ''' </summary>
        Public Property DefValue As String
            Get
                Return _DefValue.Trim()
            End Get
            Set(value As String)
                _DefValue = value
            End Set
        End Property

        ''' <summary>
        ''' Written as 1 or 0 to TOTALIZABLE, and only by the FN branches, including the relational
        ''' copy.
        ''' </summary>
        Public Property Totalizable As Boolean
            Get
                Return _Totalizable
            End Get
            Set(value As Boolean)
                _Totalizable = value
            End Set
        End Property

        ''' <summary>
        ''' Written as 1 or 0 to HOURTYPE, only by the text group, both to the row and to its
        ''' relational copies.
        ''' </summary>
        Public Property HourType As Boolean
            Get
                Return _HourType
            End Get
            Set(value As Boolean)
                _HourType = value
            End Set
        End Property

        Public Property EnvironmentVariable As CLS_EnvironmentVariables.eVariable
            Get
                Return _EnvironmentVariable
            End Get
            Set(value As CLS_EnvironmentVariables.eVariable)
                _EnvironmentVariable = value
            End Set
        End Property

        ''' <summary>
        ''' Returned untrimmed. Written to DISPLAYFORMAT for the row itself in every branch of both
        ''' methods and never to relational copies.
        ''' </summary>
        Public Property DisplayFormat As String
            Get
                Return _DisplayFormat
            End Get
            Set(value As String)
                _DisplayFormat = value
            End Set
        End Property

        ''' <summary>
        ''' Both parameter properties are written in every insert and in both statements of every
        ''' update branch, so they always reach relational copies.
        ''' </summary>
        Public Property FunctionInParameters As String
            Get
                Return _FunctionInParameters
            End Get
            Set(value As String)
                _FunctionInParameters = value
            End Set
        End Property

        Public Property FunctionOutParameters As String
            Get
                Return _FunctionOutParameters
            End Get
            Set(value As String)
                _FunctionOutParameters = value
            End Set
        End Property

        Public Property IsCheckBoxField As Boolean
            Get
                Return _IsCheckBoxField
            End Get
            Set(value As Boolean)
                _IsCheckBoxField = value
            End Set
        End Property

#End Region

#Region "Funciones Y Procedimientos"

        ''' <summary>
        ''' Sets the starting width to 110. A TEXTO, LOOKUP or LINK field inserted without changing
        ''' Width stores ANCHO 110, while a CHOICE insert stores 112 whatever the width.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Width = 110
        End Sub

        ''' <summary>
        ''' Builds one INSERT for the field's type group, runs it with ExecuteScalar and returns the
        ''' identity produced by the trailing SELECT SCOPE_IDENTITY(). It returns 0 without calling
        ''' the database when Nombre is reserved, when the type is not handled, or when an FN field
        ''' has an unusable letter.
        ''' </summary>
        Public Function Insert_() As Integer

            Dim reg As Integer = 0
            Dim query = String.Empty

            Try

                ' The reserved-name test runs on the trimmed Nombre before any SQL is built. A
                ' rejected name shows the field's description in the message and leaves reg at 0.
                If Not isReservedName(_Nombre.Trim()) Then

                    Select Case _TipoCampo.Trim.ToUpper

                        Case "TEXTO", "CHOICE", "LOOKUP", "LINK"

                            Dim campo As String = String.Empty

                            ' campo becomes the TIPO value. CHOICE and LOOKUP keep their names,
                            ' LINK is saved as FILE, and TEXTO is saved as "0", so the stored type
                            ' differs from TipoCampo for two members of the group.
                            If _TipoCampo.Trim.ToUpper = "CHOICE" Then
                                campo = "CHOICE"
                            ElseIf _TipoCampo.Trim.ToUpper = "LOOKUP" Then
                                campo = "LOOKUP"
                            ElseIf _TipoCampo.Trim.ToUpper = "LINK" Then
                                campo = "FILE"
                            Else
                                campo = "0"
                            End If

                            ' The thirty-two columns and values must stay aligned position by
                            ' position, and most values come from the untrimmed fields. ANCHO
                            ' takes Width for TEXTO, LOOKUP and LINK but a fixed 112 for CHOICE:
                            ' with Width 200, a LOOKUP stores 200 and a CHOICE stores 112.
                            ' HourType becomes 1 or 0.
                            query = "INSERT INTO TPLANTILLACAMPOS (ID,DESCRIPCION,TIPO,CONFIGURACION,OBLIGATORIO,LONGITUD,TABINDEX,ANCHO,NOMBRECOLUMNA," &
                                "CAMPO_PADRE,CAMPO_FILTRO,ID_PLANTILLA,NOMBRE_CAMPO_BNG,ES_CAMPO_LLAVE_BNG,TABLA_BNG,OCULTO,ACTUALIZA_CHEK,DUPLICADO, " &
                                "MULTIPLE,SOLO_LECTURA,RELACIONAL,NOMBRE,DOCUMENTACION,VALIDACION_ESPECIAL,FUNCION_ESPECIAL,FUNCION_AUTOMATICA, " &
                                "DEFVALUE,HOURTYPE,ENVIRONMENTVARIABLE,DISPLAYFORMAT,FUNCTIONINPARAMETERS,FUNCTIONOUTPARAMETERS) VALUES (" &
                                _ID_Plantilla & ",'" & sqlEscape(_Descripcion) & "','" & campo & "'," & _Configuracion & ",'" & sqlEscape(_Obligatorio) & "'," &
                                _Longitud & "," & TabIndex & "," &
                                IIf(_TipoCampo.Trim.ToUpper = "TEXTO" OrElse _TipoCampo.Trim.ToUpper = "LOOKUP" OrElse _TipoCampo.Trim.ToUpper = "LINK", Width, 112) &
                                ",'" & sqlEscape(_NombreColumna) & "','" & sqlEscape(_Campo_Padre) & "'," & "'" & sqlEscape(_Campo_Filtro) & "'," &
                                ID_Plantilla & ",'" & sqlEscape(_Nombre_Campo_BNG) & "','" & sqlEscape(_Es_Campo_Llave_BNG) & "'," & _Tabla_BNG & ",'" &
                                sqlEscape(_Oculto) & "'," & "'" & sqlEscape(_ActualizaCheca) & "'," & "'" & sqlEscape(_Duplicado) & "','" &
                                sqlEscape(Multiple) & "','" & sqlEscape(SoloLectura) & "','" & sqlEscape(_Relacional) & "','" & sqlEscape(_Nombre) & "'," &
                                "'" & sqlEscape(_Documentacion) & "','" & sqlEscape(_ValidacionEspecial) & "','" & sqlEscape(_FuncionEspecial) & "','" &
                                sqlEscape(_FuncionAutomatica) & "','" & sqlEscape(_DefValue) & "'," & IIf(_HourType, 1, 0) & "," & _EnvironmentVariable & ",'" &
                                sqlEscape(_DisplayFormat) & "','" & sqlEscape(FunctionInParameters) & "','" & sqlEscape(FunctionOutParameters) & "')"

                            ' Putting SELECT SCOPE_IDENTITY() in the same batch as the INSERT
                            ' makes ExecuteScalar return the identity generated by that INSERT,
                            ' which becomes the method's result.
                            query &= "; SELECT SCOPE_IDENTITY()"

                        ' Only CHECK writes PASSWORD, TABLAPASSWORD and WS. It writes no
                        ' TIPO, LONGITUD, ANCHO, MULTIPLE or HOURTYPE, so those columns keep
                        ' whatever the table gives them.
                        Case "CHECK"

                            ' Integer settings such as Configuracion, TabIndex, Tabla_BNG and
                            ' TablaPassword go in unquoted, and every text setting goes through
                            ' sqlEscape inside single quotes. A new column has to be added at the
                            ' same position in both lists, thirty each.
                            query = "INSERT INTO TPLANTILLACAMPOS (ID,DESCRIPCION,CONFIGURACION,OBLIGATORIO,TABINDEX,NOMBRECOLUMNA,CAMPO_PADRE,CAMPO_FILTRO, " &
                                "ID_PLANTILLA,NOMBRE_CAMPO_BNG,ES_CAMPO_LLAVE_BNG,TABLA_BNG,PASSWORD,OCULTO,ACTUALIZA_CHEK,TABLAPASSWORD,WS,DUPLICADO, " &
                                "SOLO_LECTURA,RELACIONAL,NOMBRE,DOCUMENTACION,VALIDACION_ESPECIAL,FUNCION_ESPECIAL,FUNCION_AUTOMATICA,DEFVALUE, " &
                                "ENVIRONMENTVARIABLE,DISPLAYFORMAT,FUNCTIONINPARAMETERS,FUNCTIONOUTPARAMETERS) VALUES (" &
                                _ID_Plantilla & ",'" & sqlEscape(_Descripcion) & "'," & _Configuracion & ",'" & sqlEscape(Obligatorio) & "'," & TabIndex & ",'" &
                                sqlEscape(_NombreColumna) & "','" & sqlEscape(_Campo_Padre) & "','" & sqlEscape(_Campo_Filtro) & "'," & _ID_Plantilla & ",'" &
                                sqlEscape(_Nombre_Campo_BNG) & "','" & sqlEscape(_Es_Campo_Llave_BNG) & "'," & _Tabla_BNG & ",'" & sqlEscape(_Password) & "','" &
                                sqlEscape(_Oculto) & "','" & sqlEscape(_ActualizaCheca) & "'," & _TablaPassword & ",'" & sqlEscape(_WebService) & "','" &
                                sqlEscape(_Duplicado) & "','" & sqlEscape(_SoloLectura) & "','" & sqlEscape(_Relacional) & "','" & sqlEscape(_Nombre) & "','" &
                                sqlEscape(_Documentacion) & "','" & sqlEscape(_ValidacionEspecial) & "','" & sqlEscape(_FuncionEspecial) & "','" &
                                sqlEscape(_FuncionAutomatica) & "','" & sqlEscape(_DefValue) & "'," & CInt(_EnvironmentVariable) & ",'" &
                                sqlEscape(_DisplayFormat) & "','" & sqlEscape(FunctionInParameters) & "','" & sqlEscape(FunctionOutParameters) & "')"

                            query &= "; SELECT SCOPE_IDENTITY()"

                        Case "FN"

                            ' The emptiness test uses the trimmed value, but the letter test uses
                            ' the first character of the untrimmed value. So "B" passes, "7"
                            ' fails, and " B" fails because its first stored character is a space.
                            ' A failure shows a message and leaves query empty, so nothing runs
                            ' and 0 is returned.
                            If _Letra.Trim() <> String.Empty AndAlso Char.IsLetter(_Letra(0)) Then

                                ' FN is the only branch that guards against a duplicate. When the
                                ' template already has a row with this trimmed NOMBRE, the INSERT
                                ' is skipped and SCOPE_IDENTITY() has no identity from this batch,
                                ' so it yields NULL.
                                query = "IF NOT EXISTS (SELECT 1 FROM TPLANTILLACAMPOS WHERE NOMBRE = '" & sqlEscape(_Nombre.Trim()) &
                                    "' AND ID_PLANTILLA = " & _ID_Plantilla & ") "

                                ' These thirty-four columns put OBLIGATORIO before CONFIGURACION,
                                ' unlike the other branches, so copy positions with care.
                                ' Validacion, Formula, OrdenCalculo, LinkToBook, LinkaVista and
                                ' Totalizable reach the table only through the FN branches, and
                                ' Letra only through this insert.
                                query &= "INSERT INTO TPLANTILLACAMPOS (ID,DESCRIPCION,OBLIGATORIO,CONFIGURACION,TABINDEX,NOMBRECOLUMNA,VALIDACION,CAMPO_PADRE, " &
                                    "CAMPO_FILTRO,ID_PLANTILLA,NOMBRE_CAMPO_BNG,ES_CAMPO_LLAVE_BNG,TABLA_BNG,OCULTO,ACTUALIZA_CHEK,FORMULA,LETRA,ORDEN_CALCULO, " &
                                    "DUPLICADO,SOLO_LECTURA,RELACIONAL,NOMBRE,DOCUMENTACION,VALIDACION_ESPECIAL,FUNCION_ESPECIAL,FUNCION_AUTOMATICA,LINKTOBOOK, " &
                                    "LINKTOVIEW,DEFVALUE,TOTALIZABLE,ENVIRONMENTVARIABLE,DISPLAYFORMAT,FUNCTIONINPARAMETERS,FUNCTIONOUTPARAMETERS) VALUES (" &
                                    _ID_Plantilla & ",'" & sqlEscape(_Descripcion) & "','" & sqlEscape(Obligatorio) & "'," & _Configuracion & "," & TabIndex & ",'" &
                                    sqlEscape(_NombreColumna) & "','" & sqlEscape(_Validacion) & "','" & sqlEscape(_Campo_Padre) & "','" & sqlEscape(_Campo_Filtro) & "'," &
                                    _ID_Plantilla & ",'" & sqlEscape(_Nombre_Campo_BNG) & "','" & sqlEscape(_Es_Campo_Llave_BNG) & "'," & _Tabla_BNG & ",'" &
                                    sqlEscape(_Oculto) & "','" & sqlEscape(_ActualizaCheca) & "','" & sqlEscape(_Formula) & "','" & sqlEscape(_Letra) & "'," &
                                    _OrdenCalculo & ",'" & sqlEscape(_Duplicado) & "','" & sqlEscape(_SoloLectura) & "','" & sqlEscape(_Relacional) & "','" &
                                    sqlEscape(_Nombre) & "','" & sqlEscape(_Documentacion) & "','" & sqlEscape(_ValidacionEspecial) & "','" &
                                    sqlEscape(_FuncionEspecial) & "','" & sqlEscape(_FuncionAutomatica) & "'," & LinkToBook & "," & _LinkaVista & ",'" &
                                    sqlEscape(_DefValue) & "'," & IIf(_Totalizable, 1, 0) & "," & _EnvironmentVariable & ",'" & sqlEscape(_DisplayFormat) & "','" &
                                    sqlEscape(FunctionInParameters) & "','" & sqlEscape(FunctionOutParameters) & "')"

                                ' The IF NOT EXISTS governs only the INSERT, so this SELECT runs
                                ' whether or not a row was added.
                                query &= "; SELECT SCOPE_IDENTITY()"
                            Else
                                MessageBox.Show(String.Format("The letter of field '{0}' is not valid.", _Descripcion), "Formula", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If

                    End Select

                    ' An empty query means no branch built SQL, because of an unhandled type or an
                    ' unusable FN letter, so the database is not called and reg stays 0.
                    If query.Trim() <> String.Empty Then
                        ' SCOPE_IDENTITY() yields a SQL Server numeric value, which CInt narrows
                        ' to Integer. A value outside the Integer range would raise an
                        ' OverflowException that the Catch below reports.
                        reg = CInt(SqlHelper.ExecuteScalar(query, CONFIG.CONN_STRING_BOOK))
                    End If
                Else
                    MessageBox.Show(String.Format("Column name '{0}' is not permitted!", _Descripcion.Trim()), "Configurator", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                ' Reached on every path that raised no exception, carrying the new identity or 0.
                Return reg

            Catch ex As Exception
                ' After this message the function ends without a Return, so Visual Basic supplies
                ' the Integer default and the caller gets 0.
                MessageBox.Show(String.Format("Error configuring field {0}", ex.Message))
            End Try

        End Function

        ''' <summary>
        ''' Sends two statements per branch: one rewrites the row whose ID_DATOS equals ID_Datos,
        ''' and one copies the shared settings to relational rows of the same name. OBLIGATORIO,
        ''' TABINDEX, OCULTO, ACTUALIZA_CHEK, SOLO_LECTURA, DEFVALUE, ENVIRONMENTVARIABLE,
        ''' DISPLAYFORMAT and, for the text group, ANCHO go only into the first statement. TIPO,
        ''' NOMBRE, NOMBRECOLUMNA, LETRA and ID_PLANTILLA are never written here.
        ''' </summary>
        Public Function Update_() As Integer

            Dim reg = 0
            Dim query As String = String.Empty

            Try

                Select Case _TipoCampo.Trim.ToUpper

                    ' LINK is saved as the other text types are, as Insert_ accepts it with them.
                    Case "TEXTO", "CHOICE", "LOOKUP", "LINK"

                        ' ANCHO takes Width for CHOICE too. A CHOICE inserted with 112 therefore
                        ' gets the grid width once updated, which is 110 if Width was left at the
                        ' constructor's value.
                        query = "UPDATE TPLANTILLACAMPOS set DESCRIPCION = '" & sqlEscape(Descripcion) & "', LONGITUD = " & Longitud & ", " &
                            "ANCHO = " & Width & ", " &
                            "OBLIGATORIO = '" & sqlEscape(Obligatorio) & "', " &
                            "CONFIGURACION = " & Configuracion & ", " &
                            "TABINDEX = " & TabIndex & ", " &
                            "CAMPO_PADRE = '" & sqlEscape(Campo_Padre) & "', " &
                            "CAMPO_FILTRO = '" & sqlEscape(Campo_Filtro) & "', " &
                            "NOMBRE_CAMPO_BNG = '" & sqlEscape(Nombre_Campo_BNG) & "', " &
                            "ES_CAMPO_LLAVE_BNG = '" & sqlEscape(Es_Campo_Llave_BNG) & "', " &
                            "TABLA_BNG = " & Tabla_BNG & ", " &
                            "OCULTO = '" & sqlEscape(Oculto) & "', " &
                            "ACTUALIZA_CHEK = '" & sqlEscape(_ActualizaCheca) & "', " &
                            "SOLO_LECTURA = '" & sqlEscape(SoloLectura) & "', " &
                            "DUPLICADO = '" & sqlEscape(Duplicado) & "', " &
                            "MULTIPLE = '" & sqlEscape(Multiple) & "', " &
                            "RELACIONAL = '" & sqlEscape(Relacional) & "', " &
                            "DOCUMENTACION = '" & sqlEscape(Documentacion) & "', " &
                            "VALIDACION_ESPECIAL = '" & sqlEscape(ValidacionEspecial) & "', " &
                            "FUNCION_ESPECIAL = '" & sqlEscape(FuncionEspecial) & "', " &
                            "FUNCION_AUTOMATICA = '" & sqlEscape(FuncionAutomatica) & "', " &
                            "DEFVALUE = '" & sqlEscape(DefValue.Trim) & "', HOURTYPE = " &
                            IIf(_HourType, 1, 0) & ", ENVIRONMENTVARIABLE = " &
                            _EnvironmentVariable & ", DISPLAYFORMAT = '" &
                            sqlEscape(_DisplayFormat) & "', FUNCTIONINPARAMETERS = '" &
                            sqlEscape(FunctionInParameters) & "', FUNCTIONOUTPARAMETERS = '" &
                            sqlEscape(FunctionOutParameters) & "' WHERE ID_DATOS = " &
                            ID_Datos & ";" & vbCrLf

                        ' Matches rows by trimmed NOMBRE with RELACIONAL '1' across the whole
                        ' table rather than this template, skips the row just updated, and ignores
                        ' TIPO. Example: rows 10, 11 and 12 are named Total with RELACIONAL '1'.
                        ' Updating ID_Datos 10 rewrites row 10 fully and copies LONGITUD,
                        ' MULTIPLE, HOURTYPE and the other listed settings to rows 11 and 12,
                        ' while their ANCHO, TABINDEX and DEFVALUE stay as they were.
                        query &= "UPDATE TPLANTILLACAMPOS set DESCRIPCION = '" & sqlEscape(_Descripcion) & "', LONGITUD = " & Longitud & ", " &
                            "CONFIGURACION = " & Configuracion & ", " &
                            "CAMPO_PADRE = '" & sqlEscape(Campo_Padre) & "', " &
                            "CAMPO_FILTRO = '" & sqlEscape(Campo_Filtro) & "', " &
                            "NOMBRE_CAMPO_BNG = '" & sqlEscape(Nombre_Campo_BNG) & "', " &
                            "ES_CAMPO_LLAVE_BNG = '" & sqlEscape(Es_Campo_Llave_BNG) & "', " &
                            "TABLA_BNG = " & Tabla_BNG & ", " &
                            "DUPLICADO = '" & sqlEscape(Duplicado) & "', " &
                            "MULTIPLE = '" & sqlEscape(Multiple) & "', " &
                            "RELACIONAL = '" & sqlEscape(Relacional) & "', " &
                            "DOCUMENTACION = '" & sqlEscape(Documentacion) & "', " &
                            "VALIDACION_ESPECIAL = '" & sqlEscape(ValidacionEspecial) & "', " &
                            "FUNCION_ESPECIAL = '" & sqlEscape(FuncionEspecial) & "', " &
                            "FUNCION_AUTOMATICA = '" & sqlEscape(FuncionAutomatica) & "', HOURTYPE = " &
                            IIf(_HourType, 1, 0) & ", FUNCTIONINPARAMETERS = '" &
                            sqlEscape(FunctionInParameters) & "', FUNCTIONOUTPARAMETERS = '" &
                            sqlEscape(FunctionOutParameters) & "' WHERE NOMBRE = '" &
                            sqlEscape(_Nombre.Trim()) & "' AND RELACIONAL = '1' AND ID_DATOS <> " &
                            ID_Datos & ";" & vbCrLf

                    Case "CHECK"

                        ' Besides the shared columns, the CHECK update writes PASSWORD,
                        ' TABLAPASSWORD and WS. It writes no LONGITUD, ANCHO, MULTIPLE or
                        ' HOURTYPE.
                        query = "UPDATE TPLANTILLACAMPOS set DESCRIPCION = '" & sqlEscape(Descripcion) & "', " &
                            "OBLIGATORIO = '" & sqlEscape(Obligatorio) & "', " &
                            "CONFIGURACION = " & Configuracion & ", " &
                            "TABINDEX = " & TabIndex & ", " &
                            "CAMPO_PADRE = '" & sqlEscape(Campo_Padre) & "', " &
                            "CAMPO_FILTRO = '" & sqlEscape(Campo_Filtro) & "', " &
                            "NOMBRE_CAMPO_BNG = '" & sqlEscape(Nombre_Campo_BNG) & "', " &
                            "ES_CAMPO_LLAVE_BNG = '" & sqlEscape(Es_Campo_Llave_BNG) & "', " &
                            "TABLA_BNG = " & Tabla_BNG & ", " &
                            "OCULTO = '" & sqlEscape(Oculto) & "', " &
                            "ACTUALIZA_CHEK = '" & sqlEscape(_ActualizaCheca) & "', " &
                            "SOLO_LECTURA = '" & sqlEscape(SoloLectura) & "', " &
                            "PASSWORD = '" & sqlEscape(Password) & "', " &
                            "TABLAPASSWORD = " & TablaPassword & ", " &
                            "WS = '" & sqlEscape(WebService.Trim()) & "', " &
                            "DUPLICADO = '" & sqlEscape(Duplicado) & "', " &
                            "RELACIONAL = '" & sqlEscape(Relacional) & "', " &
                            "DOCUMENTACION = '" & sqlEscape(Documentacion) & "', " &
                            "VALIDACION_ESPECIAL = '" & sqlEscape(ValidacionEspecial) & "', " &
                            "FUNCION_ESPECIAL = '" & sqlEscape(FuncionEspecial) & "', " &
                            "FUNCION_AUTOMATICA = '" & sqlEscape(FuncionAutomatica) & "', " &
                            "DEFVALUE = '" & sqlEscape(DefValue.Trim) & "', " &
                            "ENVIRONMENTVARIABLE = " & sqlEscape(CInt(_EnvironmentVariable)) & ", " &
                            "DISPLAYFORMAT = '" & sqlEscape(_DisplayFormat) & "', " &
                            "FUNCTIONINPARAMETERS = '" & sqlEscape(FunctionInParameters) & "', " &
                            "FUNCTIONOUTPARAMETERS = '" & sqlEscape(FunctionOutParameters) & "' " &
                            "WHERE ID_DATOS = " & ID_Datos & ";" & vbCrLf

                        ' Copies to the relational rows of the same name, PASSWORD, TABLAPASSWORD
                        ' and WS included, and leaves their OBLIGATORIO, TABINDEX, OCULTO,
                        ' SOLO_LECTURA and DEFVALUE as they were.
                        query &= "UPDATE TPLANTILLACAMPOS set DESCRIPCION = '" & sqlEscape(Descripcion) & "', " &
                            "CONFIGURACION = " & Configuracion & ", " &
                            "CAMPO_PADRE = '" & sqlEscape(Campo_Padre) & "', " &
                            "CAMPO_FILTRO = '" & sqlEscape(Campo_Filtro) & "', " &
                            "NOMBRE_CAMPO_BNG = '" & sqlEscape(Nombre_Campo_BNG) & "', " &
                            "ES_CAMPO_LLAVE_BNG = '" & sqlEscape(Es_Campo_Llave_BNG) & "', " &
                            "TABLA_BNG = " & Tabla_BNG & ", " &
                            "PASSWORD = '" & sqlEscape(Password) & "', " &
                            "TABLAPASSWORD = " & TablaPassword & ", " &
                            "WS = '" & sqlEscape(WebService.Trim()) & "', " &
                            "DUPLICADO = '" & sqlEscape(Duplicado) & "', " &
                            "RELACIONAL = '" & sqlEscape(Relacional) & "', " &
                            "DOCUMENTACION = '" & sqlEscape(Documentacion) & "', " &
                            "VALIDACION_ESPECIAL = '" & sqlEscape(ValidacionEspecial) & "', " &
                            "FUNCION_ESPECIAL = '" & sqlEscape(FuncionEspecial) & "', " &
                            "FUNCION_AUTOMATICA = '" & sqlEscape(FuncionAutomatica) & "', " &
                            "FUNCTIONINPARAMETERS = '" & sqlEscape(FunctionInParameters) & "', " &
                            "FUNCTIONOUTPARAMETERS = '" & sqlEscape(FunctionOutParameters) & "' " &
                            "WHERE NOMBRE = '" & sqlEscape(_Nombre.Trim()) & "' AND RELACIONAL = '1' AND ID_DATOS <> " & ID_Datos & ";" & vbCrLf

                    Case "FN"

                        ' Writes VALIDACION, FORMULA, ORDEN_CALCULO, LINKTOBOOK, LINKTOVIEW and
                        ' TOTALIZABLE alongside the shared columns. LETRA keeps its inserted value
                        ' and is not checked again here.
                        query = "UPDATE TPLANTILLACAMPOS set DESCRIPCION = '" & sqlEscape(Descripcion) & "', " &
                            "OBLIGATORIO = '" & sqlEscape(Obligatorio) & "', " &
                            "CONFIGURACION = " & Configuracion & ", " &
                            "TABINDEX = " & TabIndex & ", " &
                            "VALIDACION = '" & sqlEscape(Validacion) & "', " &
                            "CAMPO_PADRE = '" & sqlEscape(Campo_Padre) & "', " &
                            "CAMPO_FILTRO = '" & sqlEscape(Campo_Filtro) & "', " &
                            "NOMBRE_CAMPO_BNG = '" & sqlEscape(Nombre_Campo_BNG) & "', " &
                            "ES_CAMPO_LLAVE_BNG = '" & sqlEscape(Es_Campo_Llave_BNG) & "', " &
                            "TABLA_BNG = " & Tabla_BNG & ", " &
                            "OCULTO = '" & sqlEscape(Oculto) & "', " &
                            "ACTUALIZA_CHEK = '" & sqlEscape(_ActualizaCheca) & "', " &
                            "DUPLICADO = '" & sqlEscape(Duplicado) & "', " &
                            "SOLO_LECTURA = '" & sqlEscape(SoloLectura) & "', " &
                            "FORMULA = '" & sqlEscape(Formula) & "', " &
                            "ORDEN_CALCULO = " & OrdenCalculo & ", " &
                            "RELACIONAL = '" & sqlEscape(Relacional) & "', " &
                            "DOCUMENTACION = '" & sqlEscape(Documentacion) & "', " &
                            "VALIDACION_ESPECIAL = '" & sqlEscape(ValidacionEspecial) & "', " &
                            "FUNCION_ESPECIAL = '" & sqlEscape(FuncionEspecial) & "', " &
                            "FUNCION_AUTOMATICA = '" & sqlEscape(FuncionAutomatica) & "', " &
                            "LINKTOBOOK = " & LinkToBook & ", " &
                            "LINKTOVIEW = " & LinkaVista & ", " &
                            "DEFVALUE = '" & sqlEscape(DefValue.Trim) & "', TOTALIZABLE = " &
                            IIf(_Totalizable, 1, 0) & ", ENVIRONMENTVARIABLE = " &
                            _EnvironmentVariable & ", DISPLAYFORMAT = '" &
                            sqlEscape(_DisplayFormat) & "', FUNCTIONINPARAMETERS = '" &
                            sqlEscape(FunctionInParameters) & "', FUNCTIONOUTPARAMETERS = '" &
                            sqlEscape(FunctionOutParameters) & "' WHERE ID_DATOS = " &
                            ID_Datos & ";" & vbCrLf

                        ' Among the FN settings of the first statement, LINKTOBOOK is the only one
                        ' not copied here. Related rows therefore keep their own LINKTOBOOK while
                        ' receiving VALIDACION, FORMULA, ORDEN_CALCULO, LINKTOVIEW and
                        ' TOTALIZABLE.
                        query &= "UPDATE TPLANTILLACAMPOS set DESCRIPCION = '" & sqlEscape(Descripcion) & "', " &
                            "CONFIGURACION = " & Configuracion & ", " &
                            "VALIDACION = '" & sqlEscape(Validacion) & "', " &
                            "CAMPO_PADRE = '" & sqlEscape(Campo_Padre) & "', " &
                            "CAMPO_FILTRO = '" & sqlEscape(Campo_Filtro) & "', " &
                            "NOMBRE_CAMPO_BNG = '" & sqlEscape(Nombre_Campo_BNG) & "', " &
                            "ES_CAMPO_LLAVE_BNG = '" & sqlEscape(Es_Campo_Llave_BNG) & "', " &
                            "TABLA_BNG = " & Tabla_BNG & ", " &
                            "FORMULA = '" & sqlEscape(Formula) & "', " &
                            "ORDEN_CALCULO = " & OrdenCalculo & ", " &
                            "DUPLICADO = '" & sqlEscape(Duplicado) & "', " &
                            "RELACIONAL = '" & sqlEscape(Relacional) & "', " &
                            "DOCUMENTACION = '" & sqlEscape(Documentacion) & "', " &
                            "VALIDACION_ESPECIAL = '" & sqlEscape(ValidacionEspecial) & "', " &
                            "FUNCION_ESPECIAL = '" & sqlEscape(FuncionEspecial) & "', " &
                            "FUNCION_AUTOMATICA = '" & sqlEscape(FuncionAutomatica) & "', " &
                            "LINKTOVIEW = " & LinkaVista & ", TOTALIZABLE = " &
                            IIf(_Totalizable, 1, 0) & ", FUNCTIONINPARAMETERS = '" &
                            sqlEscape(FunctionInParameters) & "', FUNCTIONOUTPARAMETERS = '" &
                            sqlEscape(FunctionOutParameters) & "' WHERE NOMBRE = '" &
                            sqlEscape(_Nombre.Trim()) & "' AND RELACIONAL = '1' AND ID_DATOS <> " &
                            ID_Datos & ";" & vbCrLf

                End Select

                ' The statements of the batch run together through one ExecuteNonQuery call. The
                ' rows they changed are returned as the method's value, or 0 when no statement was
                ' built.
                If Not query.Trim() = String.Empty Then
                    ' If the first statement matches no row, the second still runs, so related
                    ' rows can change even when ID_Datos points nowhere.
                    reg = SqlHelper.ExecuteNonQuery(query, CONFIG.CONN_STRING_BOOK)
                End If

                Return reg

            Catch ex As Exception
                ' Any exception, including a database error from either statement, is shown here.
                ' The function then ends without a Return, so it yields 0.
                MessageBox.Show(String.Format("Error updating column {0}", ex.Message), "Configurator", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End Function

#End Region

    End Class
End Namespace

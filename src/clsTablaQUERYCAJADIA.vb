''' <summary>
''' Holds the payments received by one branch's cash desk between FechaInicial and FechaFinal, one
''' row per payment detail, in Datos. It keeps a cursor over those rows and copies the row under the
''' cursor into the lcl_ fields that back the public properties. Guardar and Eliminar write the
''' current fields back by IDMAEDPCE.
''' </summary>
Public Class clsTablaQUERYCAJADIA
    '			Descripci=n:			clsTablaQUERYCAJADIA
    '			Tabla:						QUERYCAJADIA

    ' Declaraci=n de variables locales para las propiedades
    Dim lcl_ConnectionString As String = sConexion                      ' Cadena de conexi=n.
    Dim lcl_Tabla As String = "QUERY"                                   ' Tabla.
    Dim lcl_DireccionDatos As String = ""                               ' Direcci=n de los datos.
    Dim lcl_ProveedorDeDatos As String = ""                             ' Proveedor de datos.
    ''' <summary>
    ''' -1 means there is no current row. RecargaDatosTabla sets it to 0 or -1, and the Move methods
    ''' keep it between 0 and Datos.Rows.Count - 1.
    ''' </summary>
    Dim lcl_Indice As Int32 = -1                                        ' Pocisici=n actual dentro de la tabla.
    ''' <summary>
    ''' This is a snapshot of the row count, not a live one. Only RecargaDatosTabla and
    ''' CuentaRegistros set it, so after a select through EjecutaQry or a Rows.Remove in Eliminar it
    ''' keeps its old value until CuentaRegistros is called.
    ''' </summary>
    Dim lcl_CantidadRegistros As Int32                                  ' Cantidad de registros que posee el objeto Datos.
    ''' <summary>
    ''' Only the Move methods change BOF and EOF. RecargaDatosTabla, Indice and Buscar leave them as
    ''' they were, so read them only right after a Move call.
    ''' </summary>
    Dim lcl_BOF As Boolean                                              ' Inicio de los datos.
    Dim lcl_EOF As Boolean                                              ' Final de los datos.
    ''' <summary>
    ''' Every SqlParameter in this collection is added to the select command on each EjecutaQry
    ''' call, whatever verb the query starts with.
    ''' </summary>
    Dim lcl_Parametros As New Collection                                ' Parametros que se pueden utilizar en el string QRY.
    Dim lcl_CampoClave As String = "IDMAEDPCE"                                  ' Campo clave para el m=todo Buscar y Guardar o Actualizar.
    ''' <summary>
    ''' Datos is public, so callers can change it directly. CargaDatos reads whatever columns it
    ''' happens to hold, and Guardar and Eliminar look rows up in it by IDMAEDPCE.
    ''' </summary>
    Public Datos As New DataTable                                       ' Tabla que contendr= los datos.
    Public oCon As New SqlClient.SqlConnection                          ' Conexi=n con la base de datos.
    ''' <summary>
    ''' Guardar always issues an UPDATE and never reads this flag. The flag only records what
    ''' NuevoRegistro and Cancelar did.
    ''' </summary>
    Dim lcl_Nuevo As Boolean = False                                    ' Especifica si el registro es nuevo.
    '------------------------------
    '– Declaracion de Campos
    '------------------------------

    Dim lcl_IDMAEDPCE As Int32                                 'ID                             ;N             ;10
    Dim lcl_EMPRESA As String                                  'EMPRESA                        ;T              ;3
    Dim lcl_TIDP As String                                     'TIPO                           ;T              ;4
    Dim lcl_NUDP As String                                     'NUMERO                         ;T              ;10
    Dim lcl_ENDP As String                                     'ENTIDAD                        ;T              ;13
    Dim lcl_EMDP As String                                     'EMISOR                         ;T              ;30
    Dim lcl_SUEMDP As String                                   'SUCURSAL CUENTA                ;T              ;3
    Dim lcl_CUDP As String                                     'CUENTA                         ;T              ;30
    Dim lcl_NUCUDP As String                                   'NUMERO CUENTA                  ;T              ;30
    Dim lcl_FEEMDP As DateTime                                 'FECHA EMISION                  ;F
    Dim lcl_FEVEDP As DateTime                                 'FECHA VENCIMIENTO              ;F
    Dim lcl_MODP As String                                     'MONEDA                         ;T              ;2
    Dim lcl_TIMODP As String                                   'TIPO DE MONEDA                 ;T              ;10
    Dim lcl_TAMODP As Double                                   'TASA DE CAMBIO                 ;N             ;12,6
    Dim lcl_VADP As Double                                     'VALOR                          ;N             ;14,2
    Dim lcl_VAABDP As Double                                   'ABONO                          ;N             ;14,2
    Dim lcl_VAASDP As Double                                   'SALDO                          ;N             ;14,2
    Dim lcl_VAVUDP As Double                                   'VALOR EN USD                   ;N             ;14,2
    Dim lcl_ESASDP As String                                   'ESTADO ASIGNACION              ;T              ;1
    Dim lcl_ESPGDP As String                                   'ESTADO DEL PAGO                ;T              ;1
    Dim lcl_SUREDP As String                                   'SUCURSAL RECIBE                ;T              ;3
    Dim lcl_CJREDP As String                                   'CAJA RECIBE                    ;T              ;3
    Dim lcl_KOFUDP As String                                   'CODIGO DE FUNCION REGISTRO     ;T              ;2
    Dim lcl_KOTNDP As String                                   'CODIGO DE TIPO DE ORIGEN       ;T              ;1
    Dim lcl_SUTNDP As String                                   'SUCURSAL ORIGEN                ;T              ;3
    Dim lcl_NUTRANSMI As String                                'NUMERO TRANSMISION             ;T              ;6
    Dim lcl_NUCOCO As String                                   'NUMERO CORRELATIVO             ;T              ;6
    Dim lcl_KOTU As String                                     'KOTU                           ;T              ;1
    Dim lcl_REFANTI As String                                  'REFERENCIA ANTICIPO            ;T              ;13
    Dim lcl_DOCUENANTI As String                               'DOCUMENTO O ANTICIPO           ;T              ;18
    Dim lcl_IMDP As String                                     'INTERES MORATORIO              ;T              ;2
    Dim lcl_NULICO As String                                   'LLAVE DE TIPO DE CUPON         ;T              ;4
    Dim lcl_PERIODO As String                                  'PERIODO DE LA CUOTA            ;T              ;6
    Dim lcl_TUVOPROTES As Boolean                              'TUVOPROTES                     ;L
    Dim lcl_FECHAPROTE As DateTime                             'FECHA DE PROTESTO              ;F
    Dim lcl_RESUMEN As String                                  'MEMO                          ;T              ;17
    Dim lcl_KOENDOSO As String                                 'CODIGO DE ENTIDAD (DOSO)       ;T              ;3
    Dim lcl_NOENDOSO As String                                 'NOENDOSO                       ;T             ;15
    Dim lcl_NUVISA As String                                   'NUMERO DE LA VISA              ;T             ;13
    Dim lcl_KOVISADOR As String                                'CODIGO DEL VISADOR             ;T             ;10
    Dim lcl_ARCHIRSD As String                                 'ARCHIVO DEL RECIBO             ;T             ;10
    Dim lcl_IDRSD As Int32                                     'IDENTIFICADOR DEL RECIBO       ;N             ;10
    Dim lcl_HORAGRAB As Int32                                  'CODIGO DE ENTIDAD (DOSO)       ;N             ;10
    Dim lcl_LAHORA As DateTime                                 'LAHORA                         ;F
    Dim lcl_CUOTAS As Int32                                    'CUOTAS                         ;N             ;10
    Dim lcl_REFERENCIA As Double                               'REFERENCIA DE LA TARJETA       ;N             ;20,0
    Dim lcl_VADONDP As Double                                  'VALOR DE DONACION EN PESOS     ;N             ;14,2
    Dim lcl_IDMAEDPTB As Int32                                 'ID DEL PAGO EN TABLA B         ;N             ;10
    Dim lcl_LEY20956 As Double                                 'VALOR LEY 20956                ;N             ;14,2
    Dim lcl_VAASDP2 As Double                                  'VALOR DEL ASTO                 ;N             ;14,2
    Dim lcl_FEASDP As DateTime                                 'FECHA DEL ASIENTO              ;F
    Dim lcl_TIDOPA As String                                   'TIPO DE DOCUMENTO PAGO         ;T              ;3
    Dim lcl_IDRST As Int32                                     'ID DE RESUMEN                  ;N             ;10
    Dim lcl_ARCHIRST As String                                 'ARCHIVO DE RESUMEN             ;T             ;10
    Dim lcl_FEEMDO As DateTime                                 'FECHA DEL DOCUMENTO PAGADO     ;F
    Dim lcl_NUDOPA As String                                   'NUMERO DEL DOCUMENTO PAGADO    ;T             ;10
    Dim lcl_ULTVEN As DateTime                                 'ULTIMA VENCIMIENTO DOCUMENTO   ;F
    Dim lcl_FEER As DateTime                                   'FECHA DE RECEPCI=N DOCUMENTO   ;F
    Dim lcl_ESTADO As String                                   'ESTADO ASIGNACION              ;T              ;1
    Dim lcl_ABONADO As Double                                  'ABONADO                        ;N             ;14,3
    Dim lcl_VALOR As Double                                    'VALOR DOCUMENTO                ;N             ;14,3
    Dim lcl_NOKOENEDO As String                                'NOMBRE DE ENTIDAD AL EDO       ;T             ;30
    Dim lcl_NOKOENCE As String                                 'NOMBRE DE ENTIDAD EMISOR       ;T             ;30
    Dim lcl_ANTI As String                                     'ANTICIPO PAGADO                ;T             ;18
    Dim lcl_OTRO As String                                     'OTROS DOCS. PAGADOS            ;T             ;30
    Dim lcl_Sucursal As String
    Dim lcl_FechaInicial As Date
    Dim lcl_FechaFinal As Date

    'CONTRUYO LAS PROPIEDADES DE LOS CAMPOS
    ' - Propiedades - 
    Public Property FechaFinal As DateTime
        Get
            FechaFinal = lcl_FechaFinal
        End Get
        Set(ByVal value As DateTime)
            lcl_FechaFinal = value
        End Set
    End Property
    Public Property FechaInicial As DateTime
        Get
            FechaInicial = lcl_FechaInicial
        End Get
        Set(ByVal value As DateTime)
            lcl_FechaInicial = value
        End Set
    End Property
    Public Property Sucursal As String
        Get
            Sucursal = lcl_Sucursal
        End Get
        Set(ByVal value As String)
            lcl_Sucursal = value
        End Set
    End Property
    ' Par=metros que se pueden utilizar en el string QRY.
    Public Property Parametros() As Collection
        Get
            Parametros = lcl_Parametros
        End Get
        Set(ByVal value As Collection)
            lcl_Parametros = value
        End Set
    End Property

    ' Indica si el registro actual es nuevo.
    Public Property Nuevo() As Boolean
        Get
            Nuevo = lcl_Nuevo
        End Get
        Set(ByVal value As Boolean)
            lcl_Nuevo = value
        End Set
    End Property
    ''' <summary>
    ''' Sets the flag and blanks the fields. No row is added to Datos and the cursor does not move.
    ''' </summary>
    Sub NuevoRegistro()
        ' Nuevo registro.
        lcl_Nuevo = True
        LimpiaDatos()
    End Sub
    Sub Cancelar()
        ' The flag is cleared before the reload so that callers see a normal record again.
        lcl_Nuevo = False
        LimpiaDatos()
        ' This reloads the fields from the row at the unchanged cursor, so they go back to the
        ' stored values.
        CargaDatos(lcl_Indice)
    End Sub

    ' Cantidad de registros que posee el objeto Datos.
    Public ReadOnly Property Count() As Integer
        Get
            ' This is a live count read from Datos, unlike CantidadRegistros, which is the
            ' snapshot from the last reload or CuentaRegistros.
            Count = Datos.Rows.Count
        End Get
    End Property
    ' Inicio de los datos.
    Public ReadOnly Property BOF() As Boolean
        Get
            BOF = lcl_BOF
        End Get
    End Property
    ' Final de los datos.
    Public ReadOnly Property EOF() As Boolean
        Get
            EOF = lcl_EOF
        End Get
    End Property
    ' Pocisici=n de dentro de la tabla.
    Public Property Indice() As Int32
        Get
            Indice = lcl_Indice
        End Get
        Set(ByVal value As Int32)
            ' The index is only checked against the CantidadRegistros snapshot: with 5 rows, 0 to
            ' 4 are accepted.
            If value >= lcl_CantidadRegistros Or value < 0 Then
                Exit Property
            End If
            lcl_Indice = value
            ' The cursor moves first and the fields are loaded from it afterwards.
            CargaDatos(value)
        End Set
    End Property

    ' Carga los datos en las propiedades desde el objeto Datos.
    Public Sub CargaDatos(ByVal vIndice As Int32)
        ' Limpia las propiedades.
        LimpiaDatos()

        ' The fields were cleared above, so an empty table or a bad index leaves every property at
        ' its default value instead of the previous row's value.
        If Datos.Rows.Count = 0 Or vIndice < 0 Or vIndice >= Datos.Rows.Count Then
            Exit Sub
        End If

        '------------------------------
        '= Asignaci=n a las propiedades
        '------------------------------

        If Datos.Columns.Contains("IDMAEDPCE") Then                                     'ID    ;N  ;10
            ' Each column is read only if the loaded query returned it, and a missing column keeps
            ' its default. IIf evaluates both branches, so the cell is always read, and the value
            ' is converted to the field's type at run time.
            lcl_IDMAEDPCE = IIf(IsDBNull(Datos.Rows(vIndice).Item("IDMAEDPCE")), 0, Datos.Rows(vIndice).Item("IDMAEDPCE"))
        End If
        If Datos.Columns.Contains("EMPRESA") Then                                       'EMPRESA    ;T          ;3
            lcl_EMPRESA = IIf(IsDBNull(Datos.Rows(vIndice).Item("EMPRESA")), "", Datos.Rows(vIndice).Item("EMPRESA"))
        End If
        If Datos.Columns.Contains("TIDP") Then                                          'TIPO    ;T          ;4
            lcl_TIDP = IIf(IsDBNull(Datos.Rows(vIndice).Item("TIDP")), "", Datos.Rows(vIndice).Item("TIDP"))
        End If
        If Datos.Columns.Contains("NUDP") Then                                          'NUMERO    ;T          ;10
            lcl_NUDP = IIf(IsDBNull(Datos.Rows(vIndice).Item("NUDP")), "", Datos.Rows(vIndice).Item("NUDP"))
        End If
        If Datos.Columns.Contains("ENDP") Then                                          'ENTIDAD    ;T          ;13
            lcl_ENDP = IIf(IsDBNull(Datos.Rows(vIndice).Item("ENDP")), "", Datos.Rows(vIndice).Item("ENDP"))
        End If
        If Datos.Columns.Contains("EMDP") Then                                          'EMISOR    ;T          ;30
            lcl_EMDP = IIf(IsDBNull(Datos.Rows(vIndice).Item("EMDP")), "", Datos.Rows(vIndice).Item("EMDP"))
        End If
        If Datos.Columns.Contains("SUEMDP") Then                                        'SUCURSAL CUENTA    ;T          ;3
            lcl_SUEMDP = IIf(IsDBNull(Datos.Rows(vIndice).Item("SUEMDP")), "", Datos.Rows(vIndice).Item("SUEMDP"))
        End If
        If Datos.Columns.Contains("CUDP") Then                                          'CUENTA    ;T          ;30
            lcl_CUDP = IIf(IsDBNull(Datos.Rows(vIndice).Item("CUDP")), "", Datos.Rows(vIndice).Item("CUDP"))
        End If
        If Datos.Columns.Contains("NUCUDP") Then                                        'NUMERO CUENTA    ;T          ;30
            lcl_NUCUDP = IIf(IsDBNull(Datos.Rows(vIndice).Item("NUCUDP")), "", Datos.Rows(vIndice).Item("NUCUDP"))
        End If
        If Datos.Columns.Contains("FEEMDP") Then                                        'FECHA EMISION    ;F
            lcl_FEEMDP = IIf(IsDBNull(Datos.Rows(vIndice).Item("FEEMDP")), "#12:00:00#", Datos.Rows(vIndice).Item("FEEMDP"))
        End If
        If Datos.Columns.Contains("FEVEDP") Then                                        'FECHA VENCIMIENTO    ;F
            lcl_FEVEDP = IIf(IsDBNull(Datos.Rows(vIndice).Item("FEVEDP")), "#12:00:00#", Datos.Rows(vIndice).Item("FEVEDP"))
        End If
        If Datos.Columns.Contains("MODP") Then                                          'MONEDA    ;T          ;2
            lcl_MODP = IIf(IsDBNull(Datos.Rows(vIndice).Item("MODP")), "", Datos.Rows(vIndice).Item("MODP"))
        End If
        If Datos.Columns.Contains("TIMODP") Then                                        'TIPO DE MONEDA    ;T          ;10
            lcl_TIMODP = IIf(IsDBNull(Datos.Rows(vIndice).Item("TIMODP")), "", Datos.Rows(vIndice).Item("TIMODP"))
        End If
        If Datos.Columns.Contains("TAMODP") Then                                        'TASA DE CAMBIO    ;N         ;12,6
            lcl_TAMODP = IIf(IsDBNull(Datos.Rows(vIndice).Item("TAMODP")), 0, Datos.Rows(vIndice).Item("TAMODP"))
        End If
        If Datos.Columns.Contains("VADP") Then                                          'VALOR    ;N         ;14,2
            lcl_VADP = IIf(IsDBNull(Datos.Rows(vIndice).Item("VADP")), 0, Datos.Rows(vIndice).Item("VADP"))
        End If
        If Datos.Columns.Contains("VAABDP") Then                                        'ABONO    ;N         ;14,2
            lcl_VAABDP = IIf(IsDBNull(Datos.Rows(vIndice).Item("VAABDP")), 0, Datos.Rows(vIndice).Item("VAABDP"))
        End If
        If Datos.Columns.Contains("VAASDP") Then                                        'SALDO    ;N         ;14,2
            lcl_VAASDP = IIf(IsDBNull(Datos.Rows(vIndice).Item("VAASDP")), 0, Datos.Rows(vIndice).Item("VAASDP"))
        End If
        If Datos.Columns.Contains("VAVUDP") Then                                        'VALOR EN USD    ;N         ;14,2
            lcl_VAVUDP = IIf(IsDBNull(Datos.Rows(vIndice).Item("VAVUDP")), 0, Datos.Rows(vIndice).Item("VAVUDP"))
        End If
        If Datos.Columns.Contains("ESASDP") Then                                        'ESTADO ASIGNACION    ;T          ;1
            lcl_ESASDP = IIf(IsDBNull(Datos.Rows(vIndice).Item("ESASDP")), "", Datos.Rows(vIndice).Item("ESASDP"))
        End If
        If Datos.Columns.Contains("ESPGDP") Then                                        'ESTADO DEL PAGO    ;T          ;1
            lcl_ESPGDP = IIf(IsDBNull(Datos.Rows(vIndice).Item("ESPGDP")), "", Datos.Rows(vIndice).Item("ESPGDP"))
        End If
        If Datos.Columns.Contains("SUREDP") Then                                        'SUCURSAL RECIBE    ;T          ;3
            lcl_SUREDP = IIf(IsDBNull(Datos.Rows(vIndice).Item("SUREDP")), "", Datos.Rows(vIndice).Item("SUREDP"))
        End If
        If Datos.Columns.Contains("CJREDP") Then                                        'CAJA RECIBE    ;T          ;3
            lcl_CJREDP = IIf(IsDBNull(Datos.Rows(vIndice).Item("CJREDP")), "", Datos.Rows(vIndice).Item("CJREDP"))
        End If
        If Datos.Columns.Contains("KOFUDP") Then                                        'CODIGO DE FUNCION REGISTRO    ;T          ;2
            lcl_KOFUDP = IIf(IsDBNull(Datos.Rows(vIndice).Item("KOFUDP")), "", Datos.Rows(vIndice).Item("KOFUDP"))
        End If
        If Datos.Columns.Contains("KOTNDP") Then                                        'CODIGO DE TIPO DE ORIGEN    ;T          ;1
            lcl_KOTNDP = IIf(IsDBNull(Datos.Rows(vIndice).Item("KOTNDP")), "", Datos.Rows(vIndice).Item("KOTNDP"))
        End If
        If Datos.Columns.Contains("SUTNDP") Then                                        'SUCURSAL ORIGEN    ;T          ;3
            lcl_SUTNDP = IIf(IsDBNull(Datos.Rows(vIndice).Item("SUTNDP")), "", Datos.Rows(vIndice).Item("SUTNDP"))
        End If
        If Datos.Columns.Contains("NUTRANSMI") Then                                     'NUMERO TRANSMISION    ;T          ;6
            lcl_NUTRANSMI = IIf(IsDBNull(Datos.Rows(vIndice).Item("NUTRANSMI")), "", Datos.Rows(vIndice).Item("NUTRANSMI"))
        End If
        If Datos.Columns.Contains("NUCOCO") Then                                        'NUMERO CORRELATIVO    ;T          ;6
            lcl_NUCOCO = IIf(IsDBNull(Datos.Rows(vIndice).Item("NUCOCO")), "", Datos.Rows(vIndice).Item("NUCOCO"))
        End If
        If Datos.Columns.Contains("KOTU") Then                                          'KOTU    ;T          ;1
            lcl_KOTU = IIf(IsDBNull(Datos.Rows(vIndice).Item("KOTU")), "", Datos.Rows(vIndice).Item("KOTU"))
        End If
        If Datos.Columns.Contains("REFANTI") Then                                       'REFERENCIA ANTICIPO    ;T          ;13
            lcl_REFANTI = IIf(IsDBNull(Datos.Rows(vIndice).Item("REFANTI")), "", Datos.Rows(vIndice).Item("REFANTI"))
        End If
        If Datos.Columns.Contains("DOCUENANTI") Then                                    'DOCUMENTO O ANTICIPO    ;T          ;18
            lcl_DOCUENANTI = IIf(IsDBNull(Datos.Rows(vIndice).Item("DOCUENANTI")), "", Datos.Rows(vIndice).Item("DOCUENANTI"))
        End If
        If Datos.Columns.Contains("IMDP") Then                                          'INTERES MORATORIO    ;T          ;2
            lcl_IMDP = IIf(IsDBNull(Datos.Rows(vIndice).Item("IMDP")), "", Datos.Rows(vIndice).Item("IMDP"))
        End If
        If Datos.Columns.Contains("NULICO") Then                                        'LLAVE DE TIPO DE CUPON    ;T          ;4
            lcl_NULICO = IIf(IsDBNull(Datos.Rows(vIndice).Item("NULICO")), "", Datos.Rows(vIndice).Item("NULICO"))
        End If
        If Datos.Columns.Contains("PERIODO") Then                                       'PERIODO DE LA CUOTA    ;T          ;6
            lcl_PERIODO = IIf(IsDBNull(Datos.Rows(vIndice).Item("PERIODO")), "", Datos.Rows(vIndice).Item("PERIODO"))
        End If
        If Datos.Columns.Contains("TUVOPROTES") Then                                    'TUVOPROTES    ;L
            lcl_TUVOPROTES = Datos.Rows(vIndice).Item("TUVOPROTES")
        End If
        If Datos.Columns.Contains("FECHAPROTE") Then                                    'FECHA DE PROTESTO    ;F
            lcl_FECHAPROTE = IIf(IsDBNull(Datos.Rows(vIndice).Item("FECHAPROTE")), "#12:00:00#", Datos.Rows(vIndice).Item("FECHAPROTE"))
        End If
        If Datos.Columns.Contains("RESUMEN") Then                                      'MEMO    ;T          ;17
            lcl_RESUMEN = IIf(IsDBNull(Datos.Rows(vIndice).Item("RESUMEN")), "", Datos.Rows(vIndice).Item("RESUMEN"))
        End If
        If Datos.Columns.Contains("KOENDOSO") Then                                      'CODIGO DE ENTIDAD (DOSO)    ;T          ;3
            lcl_KOENDOSO = IIf(IsDBNull(Datos.Rows(vIndice).Item("KOENDOSO")), "", Datos.Rows(vIndice).Item("KOENDOSO"))
        End If
        If Datos.Columns.Contains("NOENDOSO") Then                                      'NOENDOSO    ;T          ;15
            lcl_NOENDOSO = IIf(IsDBNull(Datos.Rows(vIndice).Item("NOENDOSO")), "", Datos.Rows(vIndice).Item("NOENDOSO"))
        End If
        If Datos.Columns.Contains("NUVISA") Then                                        'NUMERO DE LA VISA    ;T          ;13
            lcl_NUVISA = IIf(IsDBNull(Datos.Rows(vIndice).Item("NUVISA")), "", Datos.Rows(vIndice).Item("NUVISA"))
        End If
        If Datos.Columns.Contains("KOVISADOR") Then                                     'CODIGO DEL VISADOR    ;T          ;10
            lcl_KOVISADOR = IIf(IsDBNull(Datos.Rows(vIndice).Item("KOVISADOR")), "", Datos.Rows(vIndice).Item("KOVISADOR"))
        End If
        If Datos.Columns.Contains("ARCHIRSD") Then                                      'ARCHIVO DEL RECIBO    ;T          ;10
            lcl_ARCHIRSD = IIf(IsDBNull(Datos.Rows(vIndice).Item("ARCHIRSD")), "", Datos.Rows(vIndice).Item("ARCHIRSD"))
        End If
        If Datos.Columns.Contains("IDRSD") Then                                         'IDENTIFICADOR DEL RECIBO    ;N         ;10
            ' Rows loaded by RecargaDatosTabla never carry DBNull here, because the query returns
            ' COALESCE(IDRSD,1). A payment without a receipt id therefore shows 1, not the 0 used
            ' for null.
            lcl_IDRSD = IIf(IsDBNull(Datos.Rows(vIndice).Item("IDRSD")), 0, Datos.Rows(vIndice).Item("IDRSD"))
        End If
        If Datos.Columns.Contains("HORAGRAB") Then                                      'CODIGO DE ENTIDAD (DOSO)    ;N         ;10
            lcl_HORAGRAB = IIf(IsDBNull(Datos.Rows(vIndice).Item("HORAGRAB")), 0, Datos.Rows(vIndice).Item("HORAGRAB"))
        End If
        If Datos.Columns.Contains("LAHORA") Then                                        'LAHORA    ;F
            lcl_LAHORA = IIf(IsDBNull(Datos.Rows(vIndice).Item("LAHORA")), "#12:00:00#", Datos.Rows(vIndice).Item("LAHORA"))
        End If
        If Datos.Columns.Contains("CUOTAS") Then                                        'CUOTAS    ;N         ;10
            lcl_CUOTAS = IIf(IsDBNull(Datos.Rows(vIndice).Item("CUOTAS")), 0, Datos.Rows(vIndice).Item("CUOTAS"))
        End If
        If Datos.Columns.Contains("REFERENCIA") Then                                    'REFERENCIA DE LA TARJETA    ;N         ;20,0
            lcl_REFERENCIA = IIf(IsDBNull(Datos.Rows(vIndice).Item("REFERENCIA")), 0, Datos.Rows(vIndice).Item("REFERENCIA"))
        End If
        If Datos.Columns.Contains("VADONDP") Then                                       'VALOR DE DONACION EN PESOS    ;N         ;14,2
            lcl_VADONDP = IIf(IsDBNull(Datos.Rows(vIndice).Item("VADONDP")), 0, Datos.Rows(vIndice).Item("VADONDP"))
        End If
        If Datos.Columns.Contains("IDMAEDPTB") Then                                     'ID DEL PAGO EN TABLA B    ;N         ;10
            lcl_IDMAEDPTB = IIf(IsDBNull(Datos.Rows(vIndice).Item("IDMAEDPTB")), 0, Datos.Rows(vIndice).Item("IDMAEDPTB"))
        End If
        If Datos.Columns.Contains("LEY20956") Then                                      'VALOR LEY 20956    ;N         ;14,2
            lcl_LEY20956 = IIf(IsDBNull(Datos.Rows(vIndice).Item("LEY20956")), 0, Datos.Rows(vIndice).Item("LEY20956"))
        End If
        If Datos.Columns.Contains("VAASDP2") Then                                        'VALOR DEL ASTO    ;N         ;14,2
            ' VAASDP2 comes from the detail row (MAEDPCD). A payment with no detail row has it
            ' null, so it becomes 0.
            lcl_VAASDP2 = IIf(IsDBNull(Datos.Rows(vIndice).Item("VAASDP2")), 0, Datos.Rows(vIndice).Item("VAASDP2"))
        End If
        If Datos.Columns.Contains("FEASDP") Then                                        'FECHA DEL ASIENTO    ;F
            lcl_FEASDP = IIf(IsDBNull(Datos.Rows(vIndice).Item("FEASDP")), "#12:00:00#", Datos.Rows(vIndice).Item("FEASDP"))
        End If
        If Datos.Columns.Contains("TIDOPA") Then                                        'TIPO DE DOCUMENTO PAGO    ;T          ;3
            lcl_TIDOPA = IIf(IsDBNull(Datos.Rows(vIndice).Item("TIDOPA")), "", Datos.Rows(vIndice).Item("TIDOPA"))
        End If
        If Datos.Columns.Contains("IDRST") Then                                     'ID DE RESUMEN    ;N         ;10
            lcl_IDRST = IIf(IsDBNull(Datos.Rows(vIndice).Item("IDRST")), 0, Datos.Rows(vIndice).Item("IDRST"))
        End If
        If Datos.Columns.Contains("ARCHIRST") Then                                      'ARCHIVO DE RESUMEN    ;T          ;10
            lcl_ARCHIRST = IIf(IsDBNull(Datos.Rows(vIndice).Item("ARCHIRST")), "", Datos.Rows(vIndice).Item("ARCHIRST"))
        End If
        If Datos.Columns.Contains("FEEMDO") Then                                        'FECHA DEL DOCUMENTO PAGADO    ;F
            ' FEEMDO, NUDOPA, ULTVEN, FEER, ESTADO, ABONADO and VALOR come from the MAEEDO join,
            ' which only matches when the detail's ARCHIRST is 'MAEEDO'. For other details they
            ' are null and fall back to the defaults.
            lcl_FEEMDO = IIf(IsDBNull(Datos.Rows(vIndice).Item("FEEMDO")), "#12:00:00#", Datos.Rows(vIndice).Item("FEEMDO"))
        End If
        If Datos.Columns.Contains("NUDOPA") Then                                        'NUMERO DEL DOCUMENTO PAGADO    ;T          ;10
            lcl_NUDOPA = IIf(IsDBNull(Datos.Rows(vIndice).Item("NUDOPA")), "", Datos.Rows(vIndice).Item("NUDOPA"))
        End If
        If Datos.Columns.Contains("ULTVEN") Then                                        'ULTIMA VENCIMIENTO DOCUMENTO    ;F
            lcl_ULTVEN = IIf(IsDBNull(Datos.Rows(vIndice).Item("ULTVEN")), "#12:00:00#", Datos.Rows(vIndice).Item("ULTVEN"))
        End If
        If Datos.Columns.Contains("FEER") Then                                          'FECHA DE RECEPCI=N DOCUMENTO    ;F
            lcl_FEER = IIf(IsDBNull(Datos.Rows(vIndice).Item("FEER")), "#12:00:00#", Datos.Rows(vIndice).Item("FEER"))
        End If
        If Datos.Columns.Contains("ESTADO") Then                                       'ESTADO ASIGNACION    ;T          ;1
            lcl_ESTADO = IIf(IsDBNull(Datos.Rows(vIndice).Item("ESTADO")), "", Datos.Rows(vIndice).Item("ESTADO"))
        End If
        If Datos.Columns.Contains("ABONADO") Then                                       'ABONADO    ;N         ;14,3
            ' A null ABONADO, meaning no MAEEDO document matched, reads as 0. That is
            ' indistinguishable from a document with nothing credited.
            lcl_ABONADO = IIf(IsDBNull(Datos.Rows(vIndice).Item("ABONADO")), 0, Datos.Rows(vIndice).Item("ABONADO"))
        End If
        If Datos.Columns.Contains("VALOR") Then                                         'VALOR DOCUMENTO    ;N         ;14,3
            lcl_VALOR = IIf(IsDBNull(Datos.Rows(vIndice).Item("VALOR")), 0, Datos.Rows(vIndice).Item("VALOR"))
        End If
        If Datos.Columns.Contains("NOKOENEDO") Then                                     'NOMBRE DE ENTIDAD AL EDO    ;T          ;30
            ' The entity name subquery returns null when no entity matches, and that becomes an
            ' empty string here.
            lcl_NOKOENEDO = IIf(IsDBNull(Datos.Rows(vIndice).Item("NOKOENEDO")), "", Datos.Rows(vIndice).Item("NOKOENEDO"))
        End If
        If Datos.Columns.Contains("NOKOENCE") Then                                      'NOMBRE DE ENTIDAD EMISOR    ;T          ;30
            lcl_NOKOENCE = IIf(IsDBNull(Datos.Rows(vIndice).Item("NOKOENCE")), "", Datos.Rows(vIndice).Item("NOKOENCE"))
        End If
        If Datos.Columns.Contains("ANTI") Then                                          'ANTICIPO PAGADO    ;T          ;18
            ' ANTI is the TIDO of the MAEEDO document matched through DOCUENANTI. It is empty when
            ' DOCUENANTI does not match any document of company '01'.
            lcl_ANTI = IIf(IsDBNull(Datos.Rows(vIndice).Item("ANTI")), "", Datos.Rows(vIndice).Item("ANTI"))
        End If
        If Datos.Columns.Contains("OTRO") Then                                          'OTROS DOCS. PAGADOS    ;T          ;30
            ' OTRO is cast to CHAR(13) in the query, so it arrives padded with spaces. 'ANTICIPO'
            ' is 8 characters and arrives with 5 trailing spaces, so compare it trimmed.
            ' 'PAGO_NOEXISTE' and 'DOCU_NOEXISTE' are exactly 13 characters.
            lcl_OTRO = IIf(IsDBNull(Datos.Rows(vIndice).Item("OTRO")), "", Datos.Rows(vIndice).Item("OTRO"))
        End If
    End Sub

    ' Mueve a la pr=xima pocisici=n del objeto Datos.
    Public Sub MoveNext()
        ' On an empty table lcl_Indice is -1 and Count - 1 is also -1, so this branch sets EOF
        ' without loading anything. At the last row the cursor stays where it is.
        If lcl_Indice >= (Datos.Rows.Count - 1) Then
            lcl_BOF = False
            lcl_EOF = True
            Exit Sub
        Else
            lcl_BOF = False
            lcl_EOF = False
            ' The cursor moves before the load, so CargaDatos always sees the new position.
            lcl_Indice = lcl_Indice + 1
            CargaDatos(lcl_Indice)
        End If
    End Sub

    ' Mueve a la anterior pocisici=n del objeto Datos.
    Public Sub MovePrevious()
        ' A cursor of 0, or -1 on an empty table, sets BOF and stays put. The fields keep whatever
        ' was loaded last.
        If lcl_Indice <= 0 Then
            lcl_BOF = True
            lcl_EOF = False
            Exit Sub
        Else
            lcl_EOF = False
            lcl_BOF = False
            lcl_Indice = lcl_Indice - 1
            CargaDatos(lcl_Indice)
        End If
    End Sub

    ' Mueve a la =ltima pocisici=n del objeto Datos.
    Public Sub MoveLast()
        ' On an empty table both flags are set and the cursor is not touched. It stays at -1 after
        ' a reload that returned nothing.
        If Datos.Rows.Count = 0 Then
            lcl_BOF = True
            lcl_EOF = True
            Exit Sub
        Else
            lcl_BOF = False
            lcl_EOF = False
            lcl_Indice = Datos.Rows.Count - 1
            CargaDatos(lcl_Indice)
        End If
    End Sub

    ' Mueve a la primera pocisici=n del objeto Datos.
    Public Sub MoveFirst()
        ' On an empty table both flags are set and the cursor is not touched.
        If Datos.Rows.Count = 0 Then
            lcl_BOF = True
            lcl_EOF = True
            Exit Sub
        Else
            lcl_BOF = False
            lcl_EOF = False
            lcl_Indice = 0
            CargaDatos(lcl_Indice)
        End If
    End Sub

    ' Limpia las propiedades de la clase.
    Private Sub LimpiaDatos()
        '------------------
        '= Limpia las varibles asignando un valor por defecto
        '------------------

        lcl_IDMAEDPCE = 0                                       'ID                             ;N              ;10
        lcl_EMPRESA = ""                                        'EMPRESA                        ;T              ;3
        lcl_TIDP = ""                                           'TIPO                           ;T              ;4
        lcl_NUDP = ""                                           'NUMERO                         ;T              ;10
        lcl_ENDP = ""                                           'ENTIDAD                        ;T              ;13
        lcl_EMDP = ""                                           'EMISOR                         ;T              ;30
        lcl_SUEMDP = ""                                         'SUCURSAL CUENTA                ;T              ;3
        lcl_CUDP = ""                                           'CUENTA                         ;T              ;30
        lcl_NUCUDP = ""                                         'NUMERO CUENTA                  ;T              ;30
        ' Nothing assigned to a DateTime gives DateTime.MinValue. A cleared date is therefore that
        ' value, not a null.
        lcl_FEEMDP = Nothing                                    'FECHA EMISION                  ;F
        lcl_FEVEDP = Nothing                                    'FECHA VENCIMIENTO              ;F
        lcl_MODP = ""                                           'MONEDA                         ;T              ;2
        lcl_TIMODP = ""                                         'TIPO DE MONEDA                 ;T              ;10
        lcl_TAMODP = 0                                          'TASA DE CAMBIO                 ;N             ;12,6
        lcl_VADP = 0                                            'VALOR                          ;N             ;14,2
        lcl_VAABDP = 0                                          'ABONO                          ;N             ;14,2
        lcl_VAASDP = 0                                          'SALDO                          ;N             ;14,2
        lcl_VAVUDP = 0                                          'VALOR EN USD                   ;N             ;14,2
        lcl_ESASDP = ""                                         'ESTADO ASIGNACION              ;T              ;1
        lcl_ESPGDP = ""                                         'ESTADO DEL PAGO                ;T              ;1
        lcl_SUREDP = ""                                         'SUCURSAL RECIBE                ;T              ;3
        lcl_CJREDP = ""                                         'CAJA RECIBE                    ;T              ;3
        lcl_KOFUDP = ""                                         'CODIGO DE FUNCION REGISTRO     ;T              ;2
        lcl_KOTNDP = ""                                         'CODIGO DE TIPO DE ORIGEN       ;T              ;1
        lcl_SUTNDP = ""                                         'SUCURSAL ORIGEN                ;T              ;3
        lcl_NUTRANSMI = ""                                      'NUMERO TRANSMISION             ;T              ;6
        lcl_NUCOCO = ""                                         'NUMERO CORRELATIVO             ;T              ;6
        lcl_KOTU = ""                                           'KOTU                           ;T              ;1
        lcl_REFANTI = ""                                        'REFERENCIA ANTICIPO            ;T              ;13
        lcl_DOCUENANTI = ""                                     'DOCUMENTO O ANTICIPO           ;T              ;18
        lcl_IMDP = ""                                           'INTERES MORATORIO              ;T              ;2
        lcl_NULICO = ""                                         'LLAVE DE TIPO DE CUPON         ;T              ;4
        lcl_PERIODO = ""                                        'PERIODO DE LA CUOTA            ;T              ;6
        ' TUVOPROTES defaults to False, so a cleared record and one that really had no protest
        ' look the same.
        lcl_TUVOPROTES = False                                  'TUVOPROTES                     ;L
        lcl_FECHAPROTE = Nothing                                'FECHA DE PROTESTO              ;F
        lcl_RESUMEN = ""                                      'MEMO                           ;T              ;17
        lcl_KOENDOSO = ""                                       'CODIGO DE ENTIDAD (DOSO)       ;T              ;3
        lcl_NOENDOSO = ""                                       'NOENDOSO                       ;T              ;15
        lcl_NUVISA = ""                                         'NUMERO DE LA VISA              ;T              ;13
        lcl_KOVISADOR = ""                                      'CODIGO DEL VISADOR             ;T              ;10
        lcl_ARCHIRSD = ""                                       'ARCHIVO DEL RECIBO             ;T              ;10
        lcl_IDRSD = 0                                           'IDENTIFICADOR DEL RECIBO       ;N              ;10
        lcl_HORAGRAB = 0                                        'CODIGO DE ENTIDAD (DOSO)       ;N              ;10
        lcl_LAHORA = Nothing                                    'LAHORA                         ;F
        lcl_CUOTAS = 0                                          'CUOTAS                         ;N              ;10
        lcl_REFERENCIA = 0                                      'REFERENCIA DE LA TARJETA       ;N             ;20,0
        lcl_VADONDP = 0                                         'VALOR DE DONACION EN PESOS     ;N             ;14,2
        lcl_IDMAEDPTB = 0                                       'ID DEL PAGO EN TABLA B         ;N              ;10
        lcl_LEY20956 = 0                                        'VALOR LEY 20956                ;N             ;14,2
        lcl_VAASDP2 = 0                                         'VALOR DEL ASTO                 ;N             ;14,2
        lcl_FEASDP = Nothing                                    'FECHA DEL ASIENTO              ;F
        lcl_TIDOPA = ""                                         'TIPO DE DOCUMENTO PAGO         ;T              ;3
        lcl_IDRST = 0                                           'ID DE RESUMEN                  ;N              ;10
        lcl_ARCHIRST = ""                                       'ARCHIVO DE RESUMEN             ;T              ;10
        lcl_FEEMDO = Nothing                                    'FECHA DEL DOCUMENTO PAGADO     ;F
        lcl_NUDOPA = ""                                         'NUMERO DEL DOCUMENTO PAGADO    ;T              ;10
        lcl_ULTVEN = Nothing                                    'ULTIMA VENCIMIENTO DOCUMENTO   ;F
        lcl_FEER = Nothing                                      'FECHA DE RECEPCI=N DOCUMENTO   ;F
        lcl_ESTADO = ""                                         'ESTADO ASIGNACION              ;T              ;1
        lcl_ABONADO = 0                                         'ABONADO                        ;N             ;14,3
        lcl_VALOR = 0                                           'VALOR DOCUMENTO                ;N             ;14,3
        lcl_NOKOENEDO = ""                                      'NOMBRE DE ENTIDAD AL EDO       ;T              ;30
        lcl_NOKOENCE = ""                                       'NOMBRE DE ENTIDAD EMISOR       ;T              ;30
        lcl_ANTI = ""                                           'ANTICIPO PAGADO                ;T              ;18
        lcl_OTRO = ""                                         'OTROS DOCS. PAGADOS            ;T              ;30
    End Sub

    'CONSTRUYO GETS Y SET
    ' - Propiedades - 
    Public Property IDMAEDPCE() As Int32                                'ID                             ;N              ;10
        Get
            IDMAEDPCE = lcl_IDMAEDPCE
        End Get
        Set(ByVal value As Int32)
            lcl_IDMAEDPCE = value
        End Set
    End Property
    Public Property EMPRESA() As String                                'EMPRESA                        ;T              ;3
        Get
            EMPRESA = lcl_EMPRESA
        End Get
        Set(ByVal value As String)
            lcl_EMPRESA = value
        End Set
    End Property
    Public Property TIDP() As String                                   'TIPO                           ;T              ;4
        Get
            TIDP = lcl_TIDP
        End Get
        Set(ByVal value As String)
            lcl_TIDP = value
        End Set
    End Property
    Public Property NUDP() As String                                   'NUMERO                         ;T              ;10
        Get
            NUDP = lcl_NUDP
        End Get
        Set(ByVal value As String)
            lcl_NUDP = value
        End Set
    End Property
    Public Property ENDP() As String                                   'ENTIDAD                        ;T              ;13
        Get
            ENDP = lcl_ENDP
        End Get
        Set(ByVal value As String)
            lcl_ENDP = value
        End Set
    End Property
    Public Property EMDP() As String                                   'EMISOR                         ;T              ;30
        Get
            EMDP = lcl_EMDP
        End Get
        Set(ByVal value As String)
            lcl_EMDP = value
        End Set
    End Property
    Public Property SUEMDP() As String                                 'SUCURSAL CUENTA                ;T              ;3
        Get
            SUEMDP = lcl_SUEMDP
        End Get
        Set(ByVal value As String)
            lcl_SUEMDP = value
        End Set
    End Property
    Public Property CUDP() As String                                   'CUENTA                         ;T              ;30
        Get
            CUDP = lcl_CUDP
        End Get
        Set(ByVal value As String)
            lcl_CUDP = value
        End Set
    End Property
    Public Property NUCUDP() As String                                 'NUMERO CUENTA                  ;T              ;30
        Get
            NUCUDP = lcl_NUCUDP
        End Get
        Set(ByVal value As String)
            lcl_NUCUDP = value
        End Set
    End Property
    Public Property FEEMDP() As DateTime                                 'FECHA EMISION                  ;F
        Get
            FEEMDP = lcl_FEEMDP
        End Get
        Set(ByVal value As DateTime)
            lcl_FEEMDP = value
        End Set
    End Property
    Public Property FEVEDP() As DateTime                                 'FECHA VENCIMIENTO              ;F
        Get
            FEVEDP = lcl_FEVEDP
        End Get
        Set(ByVal value As DateTime)
            lcl_FEVEDP = value
        End Set
    End Property
    Public Property MODP() As String                                   'MONEDA                         ;T              ;2
        Get
            MODP = lcl_MODP
        End Get
        Set(ByVal value As String)
            lcl_MODP = value
        End Set
    End Property
    Public Property TIMODP() As String                                 'TIPO DE MONEDA                 ;T              ;10
        Get
            TIMODP = lcl_TIMODP
        End Get
        Set(ByVal value As String)
            lcl_TIMODP = value
        End Set
    End Property
    Public Property TAMODP() As Double                                 'TASA DE CAMBIO                 ;N             ;12,6
        Get
            TAMODP = lcl_TAMODP
        End Get
        Set(ByVal value As Double)
            lcl_TAMODP = value
        End Set
    End Property
    Public Property VADP() As Double                                   'VALOR                          ;N             ;14,2
        Get
            VADP = lcl_VADP
        End Get
        Set(ByVal value As Double)
            lcl_VADP = value
        End Set
    End Property
    Public Property VAABDP() As Double                                 'ABONO                          ;N             ;14,2
        Get
            VAABDP = lcl_VAABDP
        End Get
        Set(ByVal value As Double)
            lcl_VAABDP = value
        End Set
    End Property
    Public Property VAASDP() As Double                                 'SALDO                          ;N             ;14,2
        Get
            VAASDP = lcl_VAASDP
        End Get
        Set(ByVal value As Double)
            lcl_VAASDP = value
        End Set
    End Property
    Public Property VAVUDP() As Double                                 'VALOR EN USD                   ;N             ;14,2
        Get
            VAVUDP = lcl_VAVUDP
        End Get
        Set(ByVal value As Double)
            lcl_VAVUDP = value
        End Set
    End Property
    Public Property ESASDP() As String                                 'ESTADO ASIGNACION              ;T              ;1
        Get
            ESASDP = lcl_ESASDP
        End Get
        Set(ByVal value As String)
            lcl_ESASDP = value
        End Set
    End Property
    Public Property ESPGDP() As String                                 'ESTADO DEL PAGO                ;T              ;1
        Get
            ESPGDP = lcl_ESPGDP
        End Get
        Set(ByVal value As String)
            lcl_ESPGDP = value
        End Set
    End Property
    Public Property SUREDP() As String                                 'SUCURSAL RECIBE                ;T              ;3
        Get
            SUREDP = lcl_SUREDP
        End Get
        Set(ByVal value As String)
            lcl_SUREDP = value
        End Set
    End Property
    Public Property CJREDP() As String                                 'CAJA RECIBE                    ;T              ;3
        Get
            CJREDP = lcl_CJREDP
        End Get
        Set(ByVal value As String)
            lcl_CJREDP = value
        End Set
    End Property
    Public Property KOFUDP() As String                                 'CODIGO DE FUNCION REGISTRO     ;T              ;2
        Get
            KOFUDP = lcl_KOFUDP
        End Get
        Set(ByVal value As String)
            lcl_KOFUDP = value
        End Set
    End Property
    Public Property KOTNDP() As String                                 'CODIGO DE TIPO DE ORIGEN       ;T              ;1
        Get
            KOTNDP = lcl_KOTNDP
        End Get
        Set(ByVal value As String)
            lcl_KOTNDP = value
        End Set
    End Property
    Public Property SUTNDP() As String                                 'SUCURSAL ORIGEN                ;T              ;3
        Get
            SUTNDP = lcl_SUTNDP
        End Get
        Set(ByVal value As String)
            lcl_SUTNDP = value
        End Set
    End Property
    Public Property NUTRANSMI() As String                              'NUMERO TRANSMISION             ;T              ;6
        Get
            NUTRANSMI = lcl_NUTRANSMI
        End Get
        Set(ByVal value As String)
            lcl_NUTRANSMI = value
        End Set
    End Property
    Public Property NUCOCO() As String                                 'NUMERO CORRELATIVO             ;T              ;6
        Get
            NUCOCO = lcl_NUCOCO
        End Get
        Set(ByVal value As String)
            lcl_NUCOCO = value
        End Set
    End Property
    Public Property KOTU() As String                                   'KOTU                           ;T              ;1
        Get
            KOTU = lcl_KOTU
        End Get
        Set(ByVal value As String)
            lcl_KOTU = value
        End Set
    End Property
    Public Property REFANTI() As String                                'REFERENCIA ANTICIPO            ;T              ;13
        Get
            REFANTI = lcl_REFANTI
        End Get
        Set(ByVal value As String)
            lcl_REFANTI = value
        End Set
    End Property
    Public Property DOCUENANTI() As String                             'DOCUMENTO O ANTICIPO           ;T              ;18
        Get
            DOCUENANTI = lcl_DOCUENANTI
        End Get
        Set(ByVal value As String)
            lcl_DOCUENANTI = value
        End Set
    End Property
    Public Property IMDP() As String                                   'INTERES MORATORIO              ;T              ;2
        Get
            IMDP = lcl_IMDP
        End Get
        Set(ByVal value As String)
            lcl_IMDP = value
        End Set
    End Property
    Public Property NULICO() As String                                 'LLAVE DE TIPO DE CUPON         ;T              ;4
        Get
            NULICO = lcl_NULICO
        End Get
        Set(ByVal value As String)
            lcl_NULICO = value
        End Set
    End Property
    Public Property PERIODO() As String                                'PERIODO DE LA CUOTA            ;T              ;6
        Get
            PERIODO = lcl_PERIODO
        End Get
        Set(ByVal value As String)
            lcl_PERIODO = value
        End Set
    End Property
    Public Property TUVOPROTES() As Boolean                            'TUVOPROTES                     ;L
        Get
            TUVOPROTES = lcl_TUVOPROTES
        End Get
        Set(ByVal value As Boolean)
            lcl_TUVOPROTES = value
        End Set
    End Property
    Public Property FECHAPROTE() As DateTime                           'FECHA DE PROTESTO              ;F
        Get
            FECHAPROTE = lcl_FECHAPROTE
        End Get
        Set(ByVal value As DateTime)
            lcl_FECHAPROTE = value
        End Set
    End Property
    Public Property RESUMEN() As String                                  'MEMO                          ;T              ;17
        Get
            RESUMEN = lcl_RESUMEN
        End Get
        Set(ByVal value As String)
            lcl_RESUMEN = value
        End Set
    End Property
    Public Property KOENDOSO() As String                               'CODIGO DE ENTIDAD (DOSO)       ;T              ;3
        Get
            KOENDOSO = lcl_KOENDOSO
        End Get
        Set(ByVal value As String)
            lcl_KOENDOSO = value
        End Set
    End Property
    Public Property NOENDOSO() As String                               'NOENDOSO                       ;T             ;15
        Get
            NOENDOSO = lcl_NOENDOSO
        End Get
        Set(ByVal value As String)
            lcl_NOENDOSO = value
        End Set
    End Property
    Public Property NUVISA() As String                                 'NUMERO DE LA VISA              ;T             ;13
        Get
            NUVISA = lcl_NUVISA
        End Get
        Set(ByVal value As String)
            lcl_NUVISA = value
        End Set
    End Property
    Public Property KOVISADOR() As String                              'CODIGO DEL VISADOR             ;T             ;10
        Get
            KOVISADOR = lcl_KOVISADOR
        End Get
        Set(ByVal value As String)
            lcl_KOVISADOR = value
        End Set
    End Property
    Public Property ARCHIRSD() As String                               'ARCHIVO DEL RECIBO             ;T             ;10
        Get
            ARCHIRSD = lcl_ARCHIRSD
        End Get
        Set(ByVal value As String)
            lcl_ARCHIRSD = value
        End Set
    End Property
    Public Property IDRSD() As Int32                                   'IDENTIFICADOR DEL RECIBO       ;N             ;10
        Get
            IDRSD = lcl_IDRSD
        End Get
        Set(ByVal value As Int32)
            lcl_IDRSD = value
        End Set
    End Property
    Public Property HORAGRAB() As Int32                                'CODIGO DE ENTIDAD (DOSO)       ;N             ;10
        Get
            HORAGRAB = lcl_HORAGRAB
        End Get
        Set(ByVal value As Int32)
            lcl_HORAGRAB = value
        End Set
    End Property
    Public Property LAHORA() As DateTime                                 'LAHORA                         ;F
        Get
            LAHORA = lcl_LAHORA
        End Get
        Set(ByVal value As DateTime)
            lcl_LAHORA = value
        End Set
    End Property
    Public Property CUOTAS() As Int32                                  'CUOTAS                         ;N             ;10
        Get
            CUOTAS = lcl_CUOTAS
        End Get
        Set(ByVal value As Int32)
            lcl_CUOTAS = value
        End Set
    End Property
    Public Property REFERENCIA() As Double                             'REFERENCIA DE LA TARJETA       ;N             ;20,0
        Get
            REFERENCIA = lcl_REFERENCIA
        End Get
        Set(ByVal value As Double)
            lcl_REFERENCIA = value
        End Set
    End Property
    Public Property VADONDP() As Double                                'VALOR DE DONACION EN PESOS     ;N             ;14,2
        Get
            VADONDP = lcl_VADONDP
        End Get
        Set(ByVal value As Double)
            lcl_VADONDP = value
        End Set
    End Property
    Public Property IDMAEDPTB() As Int32                                 'ID DEL PAGO EN TABLA B         ;N              ;10
        Get
            IDMAEDPTB = lcl_IDMAEDPTB
        End Get
        Set(ByVal value As Int32)
            lcl_IDMAEDPTB = value
        End Set
    End Property
    Public Property LEY20956() As Double                               'VALOR LEY 20956                ;N             ;14,2
        Get
            LEY20956 = lcl_LEY20956
        End Get
        Set(ByVal value As Double)
            lcl_LEY20956 = value
        End Set
    End Property
    Public Property VAASDP2() As Double                                  'VALOR DEL ASTO                 ;N             ;14,2
        Get
            VAASDP2 = lcl_VAASDP2
        End Get
        Set(ByVal value As Double)
            lcl_VAASDP2 = value
        End Set
    End Property
    Public Property FEASDP() As DateTime                               'FECHA DEL ASIENTO              ;F
        Get
            FEASDP = lcl_FEASDP
        End Get
        Set(ByVal value As DateTime)
            lcl_FEASDP = value
        End Set
    End Property
    Public Property TIDOPA() As String                                 'TIPO DE DOCUMENTO PAGO         ;T              ;3
        Get
            TIDOPA = lcl_TIDOPA
        End Get
        Set(ByVal value As String)
            lcl_TIDOPA = value
        End Set
    End Property
    Public Property IDRST() As Int32                                    'ID DE RESUMEN                  ;N              ;10
        Get
            IDRST = lcl_IDRST
        End Get
        Set(ByVal value As Int32)
            lcl_IDRST = value
        End Set
    End Property
    Public Property ARCHIRST() As String                               'ARCHIVO DE RESUMEN             ;T             ;10
        Get
            ARCHIRST = lcl_ARCHIRST
        End Get
        Set(ByVal value As String)
            lcl_ARCHIRST = value
        End Set
    End Property
    Public Property FEEMDO() As DateTime                               'FECHA DEL DOCUMENTO PAGADO     ;F
        Get
            FEEMDO = lcl_FEEMDO
        End Get
        Set(ByVal value As DateTime)
            lcl_FEEMDO = value
        End Set
    End Property
    Public Property NUDOPA() As String                                 'NUMERO DEL DOCUMENTO PAGADO    ;T             ;10
        Get
            NUDOPA = lcl_NUDOPA
        End Get
        Set(ByVal value As String)
            lcl_NUDOPA = value
        End Set
    End Property
    Public Property ULTVEN() As DateTime                               'ULTIMA VENCIMIENTO DOCUMENTO   ;F
        Get
            ULTVEN = lcl_ULTVEN
        End Get
        Set(ByVal value As DateTime)
            lcl_ULTVEN = value
        End Set
    End Property
    Public Property FEER() As DateTime                                 'FECHA DE RECEPCI=N DOCUMENTO   ;F
        Get
            FEER = lcl_FEER
        End Get
        Set(ByVal value As DateTime)
            lcl_FEER = value
        End Set
    End Property
    Public Property ESTADO() As String                                 'ESTADO ASIGNACION              ;T              ;1
        Get
            ESTADO = lcl_ESTADO
        End Get
        Set(ByVal value As String)
            lcl_ESTADO = value
        End Set
    End Property
    Public Property ABONADO() As Double                                'ABONADO                        ;N             ;14,3
        Get
            ABONADO = lcl_ABONADO
        End Get
        Set(ByVal value As Double)
            lcl_ABONADO = value
        End Set
    End Property
    Public Property VALOR() As Double                                  'VALOR DOCUMENTO                ;N             ;14,3
        Get
            VALOR = lcl_VALOR
        End Get
        Set(ByVal value As Double)
            lcl_VALOR = value
        End Set
    End Property
    Public Property NOKOENEDO() As String                              'NOMBRE DE ENTIDAD AL EDO       ;T             ;30
        Get
            NOKOENEDO = lcl_NOKOENEDO
        End Get
        Set(ByVal value As String)
            lcl_NOKOENEDO = value
        End Set
    End Property
    Public Property NOKOENCE() As String                               'NOMBRE DE ENTIDAD EMISOR       ;T             ;30
        Get
            NOKOENCE = lcl_NOKOENCE
        End Get
        Set(ByVal value As String)
            lcl_NOKOENCE = value
        End Set
    End Property
    Public Property ANTI() As String                                   'ANTICIPO PAGADO                ;T             ;18
        Get
            ANTI = lcl_ANTI
        End Get
        Set(ByVal value As String)
            lcl_ANTI = value
        End Set
    End Property
    Public Property OTRO() As String                                   'OTROS DOCS. PAGADOS            ;T             ;30
        Get
            OTRO = lcl_OTRO
        End Get
        Set(ByVal value As String)
            lcl_OTRO = value
        End Set
    End Property

    ' Cantidad de registros que posee el objeto Datos.
    Public ReadOnly Property CantidadRegistros() As Integer
        Get
            ' This is the snapshot count; see lcl_CantidadRegistros for when it goes stale.
            CantidadRegistros = lcl_CantidadRegistros
        End Get
    End Property

    ' Cadena de conexi=n.
    Public Property ConnectionString() As String
        Get
            ConnectionString = lcl_ConnectionString
        End Get
        Set(ByVal value As String)
            ' The full string is stored and given to oCon unchanged. The OleDb builder below is
            ' only used to pull out Provider and Data Source.
            lcl_ConnectionString = value
            ' Consulta y asigna proveedor de datos y direcci=n de datos a partir de la cadena de conexi=n.
            Dim oConBuilder As New OleDb.OleDbConnectionStringBuilder(value)
            ' For a SqlClient-style string with no Provider key this gives an empty string.
            lcl_ProveedorDeDatos = oConBuilder.Provider
            lcl_DireccionDatos = oConBuilder.DataSource
            ' Assigning the connection string to an open SqlConnection throws, so set this only
            ' while oCon is closed.
            oCon.ConnectionString = value
        End Set
    End Property

    ' Nombre de la tabla.
    Public ReadOnly Property Tabla() As String
        Get
            Tabla = lcl_Tabla
        End Get
    End Property

    ' Proveedor de datos.
    Public Property ProveedorDeDatos() As String
        Get
            ProveedorDeDatos = lcl_ProveedorDeDatos
        End Get
        Set(ByVal value As String)
            lcl_ProveedorDeDatos = value
            ' SqlClient takes no Provider key, so the string keeps its own keys, catalog and
            ' credentials included.
            Dim oConBuilder As New SqlClient.SqlConnectionStringBuilder(lcl_ConnectionString)
            lcl_ConnectionString = oConBuilder.ConnectionString
            oCon.ConnectionString = lcl_ConnectionString
        End Set
    End Property

    ' Direcci=n de los datos.
    Public Property DireccionDatos() As String
        Get
            DireccionDatos = lcl_DireccionDatos
        End Get
        Set(ByVal value As String)
            lcl_DireccionDatos = value
            ' Only the server changes; the other keys of the string are kept.
            Dim oConBuilder As New SqlClient.SqlConnectionStringBuilder(lcl_ConnectionString) With {.DataSource = lcl_DireccionDatos}
            lcl_ConnectionString = oConBuilder.ConnectionString
            oCon.ConnectionString = lcl_ConnectionString
        End Set
    End Property

    ' Par=metros adicionales para la cadena de conexi=n.
    Public Property ParametrosConexion() As String
        Get
            ParametrosConexion = lcl_ParametrosConexion
        End Get
        Set(ByVal value As String)
            ' The value is appended to the connection string as it stands, with no separator
            ' added. It is applied once, on the next EjecutaQry or RecargaDatosTabla, and then
            ' cleared. For example, ";Connect Timeout=30" needs its leading semicolon.
            lcl_ParametrosConexion = value
        End Set
    End Property
    Dim lcl_ParametrosConexion As String

    ' Busca un registro en base a un valor para el campo clave.
    Public Function Buscar(ByVal sValorClave As String) As Int32
        Dim aEncontrados() As DataRow
        Buscar = 0
        ' IDMAEDPCE is numeric, but the value is quoted. The DataTable filter converts '123' to
        ' the column's type before comparing.
        aEncontrados = Datos.Select("IDMAEDPCE" & " = '" & Replace(sValorClave, "'", "''") & "'")
        ' This returns how many rows match, not a position. The query yields one row per payment
        ' detail, so one IDMAEDPCE can match several rows.
        Buscar = aEncontrados.Count
        If Buscar > 0 Then
            ' Only the first match is loaded into the fields. lcl_Indice is not moved, so MoveNext
            ' and MovePrevious continue from the position held before the search.
            CargaDatos(Datos.Rows.IndexOf(aEncontrados(0)))
        End If
    End Function

    ' Busca un registro en base a un valor para el campo clave en un campo dado.
    Public Function Buscar(ByVal sValorClave As String, ByVal sCampo As String) As Int32
        Dim aEncontrados() As DataRow
        Buscar = 0
        ' The column name is wrapped in brackets so names with spaces or reserved words work in
        ' the filter. The value is compared as quoted text.
        aEncontrados = Datos.Select("[" & sCampo & "]" & " = '" & Replace(sValorClave, "'", "''") & "'")
        Buscar = aEncontrados.Count
        If Buscar > 0 Then
            CargaDatos(Datos.Rows.IndexOf(aEncontrados(0)))
        End If
    End Function

    ' Busca un registro en base a un valor para el campo clave en un campo dado.
    Public Function Buscar(ByVal iValorClave As Int32, ByVal sCampo As String) As Int32
        Dim aEncontrados() As DataRow
        Buscar = 0
        ' An integer's string form carries no decimal or group separator, so it can go into the
        ' filter unquoted.
        aEncontrados = Datos.Select("[" & sCampo & "]" & " = " & iValorClave)
        Buscar = aEncontrados.Count
        If Buscar > 0 Then
            CargaDatos(Datos.Rows.IndexOf(aEncontrados(0)))
        End If
    End Function

    ' Busca un registro en base a un valor para el campo clave en un campo dado.
    Public Function Buscar(ByVal lValorClave As Int64, ByVal sCampo As String) As Int32
        Dim aEncontrados() As DataRow
        Buscar = 0
        ' The same unquoted form is used for Int64; the match is loaded but the cursor is not
        ' moved.
        aEncontrados = Datos.Select("[" & sCampo & "]" & " = " & lValorClave)
        Buscar = aEncontrados.Count
        If Buscar > 0 Then
            CargaDatos(Datos.Rows.IndexOf(aEncontrados(0)))
        End If
    End Function

    ' Busca un registro en base a un valor para el campo clave en un campo dado.
    Public Function Buscar(ByVal dValorClave As Double, ByVal sCampo As String) As Int32
        Dim aEncontrados() As DataRow
        Buscar = 0
        ' The filter syntax needs "." as the decimal separator whatever the culture. For example,
        ' 1234,5 under a comma culture becomes 1234.5.
        aEncontrados = Datos.Select("[" & sCampo & "]" & " = " & CorrigeDecimal(dValorClave))
        Buscar = aEncontrados.Count
        If Buscar > 0 Then
            CargaDatos(Datos.Rows.IndexOf(aEncontrados(0)))
        End If
    End Function

    ' Nuevo =ndice.
    Private Function NuevoIndice() As Int32
        Dim iIndice As Int32 = 0

        If Datos.Rows.Count = 0 Then
            iIndice = 0
        Else
            ' This takes the first column of the last row plus one. If the last row's first column
            ' holds 57, the result is 58. Because it reads the last row rather than the largest
            ' value, the result depends on the row order.
            iIndice = Datos.Rows(Datos.Rows.Count - 1)(0) + 1
        End If
        Return iIndice
    End Function

    Public Function Guardar() As Int32
        Dim oCmd As SqlClient.SqlDataAdapter                        ' Comando de actualizaci=n de la tabla.
        Dim iCantidadRegistros As Int32                             ' Cantidad de registros afectados.
        Dim aRegistro() As DataRow                                  ' Array de registros, utilizado para actualizar.

        ' SqlConnection.Open throws if the connection is already open, so oCon must be closed when
        ' Guardar is called.
        oCon.Open()

        ' The WHERE clause uses the IDMAEDPCE in the fields, so the UPDATE changes every QUERY row
        ' with that id. Numeric values are written as literals through CorrigeDecimal so they
        ' always use "." as the decimal separator.
        oCmd = New SqlClient.SqlDataAdapter("", oCon) With {.UpdateCommand = New SqlClient.SqlCommand("" _
        & "UPDATE QUERY" _
        & " SET QUERY.IDMAEDPCE = " & lcl_IDMAEDPCE.ToString _
         & ", QUERY.EMPRESA = @EMPRESA" _
         & ", QUERY.TIDP = @TIDP" _
         & ", QUERY.NUDP = @NUDP" _
         & ", QUERY.ENDP = @ENDP" _
         & ", QUERY.EMDP = @EMDP" _
         & ", QUERY.SUEMDP = @SUEMDP" _
         & ", QUERY.CUDP = @CUDP" _
         & ", QUERY.NUCUDP = @NUCUDP" _
         & ", QUERY.FEEMDP = @FEEMDP" _
         & ", QUERY.FEVEDP = @FEVEDP" _
         & ", QUERY.MODP = @MODP" _
         & ", QUERY.TIMODP = @TIMODP" _
         & ", QUERY.TAMODP = " & CorrigeDecimal(lcl_TAMODP) _
         & ", QUERY.VADP = " & CorrigeDecimal(lcl_VADP) _
         & ", QUERY.VAABDP = " & CorrigeDecimal(lcl_VAABDP) _
         & ", QUERY.VAASDP = " & CorrigeDecimal(lcl_VAASDP) _
         & ", QUERY.VAVUDP = " & CorrigeDecimal(lcl_VAVUDP) _
         & ", QUERY.ESASDP = @ESASDP" _
         & ", QUERY.ESPGDP = @ESPGDP" _
         & ", QUERY.SUREDP = @SUREDP" _
         & ", QUERY.CJREDP = @CJREDP" _
         & ", QUERY.KOFUDP = @KOFUDP" _
         & ", QUERY.KOTNDP = @KOTNDP" _
         & ", QUERY.SUTNDP = @SUTNDP" _
         & ", QUERY.NUTRANSMI = @NUTRANSMI" _
         & ", QUERY.NUCOCO = @NUCOCO" _
         & ", QUERY.KOTU = @KOTU" _
         & ", QUERY.REFANTI = @REFANTI" _
         & ", QUERY.DOCUENANTI = @DOCUENANTI" _
         & ", QUERY.IMDP = @IMDP" _
         & ", QUERY.NULICO = @NULICO" _
         & ", QUERY.PERIODO = @PERIODO" _
         & ", QUERY.TUVOPROTES = @TUVOPROTES" _
         & ", QUERY.FECHAPROTE = @FECHAPROTE" _
         & ", QUERY.RESUMEN = @RESUMEN" _
         & ", QUERY.KOENDOSO = @KOENDOSO" _
         & ", QUERY.NOENDOSO = @NOENDOSO" _
         & ", QUERY.NUVISA = @NUVISA" _
         & ", QUERY.KOVISADOR = @KOVISADOR" _
         & ", QUERY.ARCHIRSD = @ARCHIRSD" _
         & ", QUERY.IDRSD = " & lcl_IDRSD.ToString _
         & ", QUERY.HORAGRAB = " & lcl_HORAGRAB.ToString _
         & ", QUERY.LAHORA = @LAHORA" _
         & ", QUERY.CUOTAS = " & lcl_CUOTAS.ToString _
         & ", QUERY.REFERENCIA = " & CorrigeDecimal(lcl_REFERENCIA) _
         & ", QUERY.VADONDP = " & CorrigeDecimal(lcl_VADONDP) _
         & ", QUERY.IDMAEDPTB = " & lcl_IDMAEDPTB.ToString _
         & ", QUERY.LEY20956 = " & CorrigeDecimal(lcl_LEY20956) _
         & ", QUERY.VAASDP2 = " & CorrigeDecimal(lcl_VAASDP2) _
         & ", QUERY.FEASDP = @FEASDP" _
         & ", QUERY.TIDOPA = @TIDOPA" _
         & ", QUERY.IDRST = " & lcl_IDRST.ToString _
         & ", QUERY.ARCHIRST = @ARCHIRST" _
         & ", QUERY.FEEMDO = @FEEMDO" _
         & ", QUERY.NUDOPA = @NUDOPA" _
         & ", QUERY.ULTVEN = @ULTVEN" _
         & ", QUERY.FEER = @FEER" _
         & ", QUERY.ESTADO = @ESTADO" _
         & ", QUERY.ABONADO = " & CorrigeDecimal(lcl_ABONADO) _
         & ", QUERY.VALOR = " & CorrigeDecimal(lcl_VALOR) _
         & ", QUERY.NOKOENEDO = @NOKOENEDO" _
         & ", QUERY.NOKOENCE = @NOKOENCE" _
         & ", QUERY.ANTI = @ANTI" _
         & ", QUERY.OTRO = @OTRO" _
        & " WHERE QUERY.IDMAEDPCE = " & lcl_IDMAEDPCE.ToString _
        & "", oCon)}

        With oCmd.UpdateCommand.Parameters
            ' A parameter whose value is Nothing counts as not supplied and makes the command
            ' fail, so a Nothing string is sent as an empty string instead.
            .AddWithValue("@EMPRESA", If(lcl_EMPRESA, ""))
            .AddWithValue("@TIDP", If(lcl_TIDP, ""))
            .AddWithValue("@NUDP", If(lcl_NUDP, ""))
            .AddWithValue("@ENDP", If(lcl_ENDP, ""))
            .AddWithValue("@EMDP", If(lcl_EMDP, ""))
            .AddWithValue("@SUEMDP", If(lcl_SUEMDP, ""))
            .AddWithValue("@CUDP", If(lcl_CUDP, ""))
            .AddWithValue("@NUCUDP", If(lcl_NUCUDP, ""))
            .AddWithValue("@MODP", If(lcl_MODP, ""))
            .AddWithValue("@TIMODP", If(lcl_TIMODP, ""))
            .AddWithValue("@ESASDP", If(lcl_ESASDP, ""))
            .AddWithValue("@ESPGDP", If(lcl_ESPGDP, ""))
            .AddWithValue("@SUREDP", If(lcl_SUREDP, ""))
            .AddWithValue("@CJREDP", If(lcl_CJREDP, ""))
            .AddWithValue("@KOFUDP", If(lcl_KOFUDP, ""))
            .AddWithValue("@KOTNDP", If(lcl_KOTNDP, ""))
            .AddWithValue("@SUTNDP", If(lcl_SUTNDP, ""))
            .AddWithValue("@NUTRANSMI", If(lcl_NUTRANSMI, ""))
            .AddWithValue("@NUCOCO", If(lcl_NUCOCO, ""))
            .AddWithValue("@KOTU", If(lcl_KOTU, ""))
            .AddWithValue("@REFANTI", If(lcl_REFANTI, ""))
            .AddWithValue("@DOCUENANTI", If(lcl_DOCUENANTI, ""))
            .AddWithValue("@IMDP", If(lcl_IMDP, ""))
            .AddWithValue("@NULICO", If(lcl_NULICO, ""))
            .AddWithValue("@PERIODO", If(lcl_PERIODO, ""))
            .AddWithValue("@RESUMEN", If(lcl_RESUMEN, ""))
            .AddWithValue("@KOENDOSO", If(lcl_KOENDOSO, ""))
            .AddWithValue("@NOENDOSO", If(lcl_NOENDOSO, ""))
            .AddWithValue("@NUVISA", If(lcl_NUVISA, ""))
            .AddWithValue("@KOVISADOR", If(lcl_KOVISADOR, ""))
            .AddWithValue("@ARCHIRSD", If(lcl_ARCHIRSD, ""))
            .AddWithValue("@TIDOPA", If(lcl_TIDOPA, ""))
            .AddWithValue("@ARCHIRST", If(lcl_ARCHIRST, ""))
            .AddWithValue("@NUDOPA", If(lcl_NUDOPA, ""))
            .AddWithValue("@ESTADO", If(lcl_ESTADO, ""))
            .AddWithValue("@NOKOENEDO", If(lcl_NOKOENEDO, ""))
            .AddWithValue("@NOKOENCE", If(lcl_NOKOENCE, ""))
            .AddWithValue("@ANTI", If(lcl_ANTI, ""))
            .AddWithValue("@OTRO", If(lcl_OTRO, ""))
            .AddWithValue("@TUVOPROTES", lcl_TUVOPROTES)
            .AddWithValue("@FEEMDP", lcl_FEEMDP)
            .AddWithValue("@FEVEDP", lcl_FEVEDP)
            .AddWithValue("@FECHAPROTE", lcl_FECHAPROTE)
            .AddWithValue("@LAHORA", lcl_LAHORA)
            .AddWithValue("@FEASDP", lcl_FEASDP)
            .AddWithValue("@FEEMDO", lcl_FEEMDO)
            .AddWithValue("@ULTVEN", lcl_ULTVEN)
            .AddWithValue("@FEER", lcl_FEER)
        End With

        ' Intenta ejecutar la consulta.
        Try
            ' Any failure is shown in a message box and reported as 0 rows.
            iCantidadRegistros = oCmd.UpdateCommand.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox(ex.Message)
            iCantidadRegistros = 0
        End Try
        ' The connection is closed before the in-memory copy is touched, so the DataTable step
        ' does not hold a connection open.
        oCmd.Dispose()
        oCon.Close()
        ' Datos is left as it is when no row was updated.
        If iCantidadRegistros = 0 Then Return 0

        ' Consulta el registro en la colecci=n.
        aRegistro = Datos.Select("IDMAEDPCE" & " = '" & lcl_IDMAEDPCE & "'")

        ' Actualiza los datos en el objeto Datos.
        aRegistro(0).BeginEdit()
        ' This requires the current IDMAEDPCE to be present in Datos. If it is missing, indexing
        ' aRegistro(0) throws. When several detail rows share the id, only the first one found is
        ' overwritten.
        aRegistro(0)("IDMAEDPCE") = lcl_IDMAEDPCE               'ID                             ;N              ;10
        aRegistro(0)("EMPRESA") = lcl_EMPRESA                   'EMPRESA                        ;T              ;3
        aRegistro(0)("TIDP") = lcl_TIDP                         'TIPO                           ;T              ;4
        aRegistro(0)("NUDP") = lcl_NUDP                         'NUMERO                         ;T              ;10
        aRegistro(0)("ENDP") = lcl_ENDP                         'ENTIDAD                        ;T              ;13
        aRegistro(0)("EMDP") = lcl_EMDP                         'EMISOR                         ;T              ;30
        aRegistro(0)("SUEMDP") = lcl_SUEMDP                     'SUCURSAL CUENTA                ;T              ;3
        aRegistro(0)("CUDP") = lcl_CUDP                         'CUENTA                         ;T              ;30
        aRegistro(0)("NUCUDP") = lcl_NUCUDP                     'NUMERO CUENTA                  ;T              ;30
        aRegistro(0)("FEEMDP") = lcl_FEEMDP                     'FECHA EMISION                  ;F
        aRegistro(0)("FEVEDP") = lcl_FEVEDP                     'FECHA VENCIMIENTO              ;F
        aRegistro(0)("MODP") = lcl_MODP                         'MONEDA                         ;T              ;2
        aRegistro(0)("TIMODP") = lcl_TIMODP                     'TIPO DE MONEDA                 ;T              ;10
        aRegistro(0)("TAMODP") = lcl_TAMODP                     'TASA DE CAMBIO                 ;N             ;12,6
        aRegistro(0)("VADP") = lcl_VADP                         'VALOR                          ;N             ;14,2
        aRegistro(0)("VAABDP") = lcl_VAABDP                     'ABONO                          ;N             ;14,2
        aRegistro(0)("VAASDP") = lcl_VAASDP                     'SALDO                          ;N             ;14,2
        aRegistro(0)("VAVUDP") = lcl_VAVUDP                     'VALOR EN USD                   ;N             ;14,2
        aRegistro(0)("ESASDP") = lcl_ESASDP                     'ESTADO ASIGNACION              ;T              ;1
        aRegistro(0)("ESPGDP") = lcl_ESPGDP                     'ESTADO DEL PAGO                ;T              ;1
        aRegistro(0)("SUREDP") = lcl_SUREDP                     'SUCURSAL RECIBE                ;T              ;3
        aRegistro(0)("CJREDP") = lcl_CJREDP                     'CAJA RECIBE                    ;T              ;3
        aRegistro(0)("KOFUDP") = lcl_KOFUDP                     'CODIGO DE FUNCION REGISTRO     ;T              ;2
        aRegistro(0)("KOTNDP") = lcl_KOTNDP                     'CODIGO DE TIPO DE ORIGEN       ;T              ;1
        aRegistro(0)("SUTNDP") = lcl_SUTNDP                     'SUCURSAL ORIGEN                ;T              ;3
        aRegistro(0)("NUTRANSMI") = lcl_NUTRANSMI               'NUMERO TRANSMISION             ;T              ;6
        aRegistro(0)("NUCOCO") = lcl_NUCOCO                     'NUMERO CORRELATIVO             ;T              ;6
        aRegistro(0)("KOTU") = lcl_KOTU                         'KOTU                           ;T              ;1
        aRegistro(0)("REFANTI") = lcl_REFANTI                   'REFERENCIA ANTICIPO            ;T              ;13
        aRegistro(0)("DOCUENANTI") = lcl_DOCUENANTI             'DOCUMENTO O ANTICIPO           ;T              ;18
        aRegistro(0)("IMDP") = lcl_IMDP                         'INTERES MORATORIO              ;T              ;2
        aRegistro(0)("NULICO") = lcl_NULICO                     'LLAVE DE TIPO DE CUPON         ;T              ;4
        aRegistro(0)("PERIODO") = lcl_PERIODO                   'PERIODO DE LA CUOTA            ;T              ;6
        aRegistro(0)("TUVOPROTES") = lcl_TUVOPROTES             'TUVOPROTES                     ;L
        aRegistro(0)("FECHAPROTE") = lcl_FECHAPROTE             'FECHA DE PROTESTO              ;F
        aRegistro(0)("RESUMEN") = lcl_RESUMEN                 'MEMO                           ;T              ;17
        aRegistro(0)("KOENDOSO") = lcl_KOENDOSO                 'CODIGO DE ENTIDAD (DOSO)       ;T              ;3
        aRegistro(0)("NOENDOSO") = lcl_NOENDOSO                 'NOENDOSO                       ;T             ;15
        aRegistro(0)("NUVISA") = lcl_NUVISA                     'NUMERO DE LA VISA              ;T             ;13
        aRegistro(0)("KOVISADOR") = lcl_KOVISADOR               'CODIGO DEL VISADOR             ;T             ;10
        aRegistro(0)("ARCHIRSD") = lcl_ARCHIRSD                 'ARCHIVO DEL RECIBO             ;T             ;10
        aRegistro(0)("IDRSD") = lcl_IDRSD                       'IDENTIFICADOR DEL RECIBO       ;N             ;10
        aRegistro(0)("HORAGRAB") = lcl_HORAGRAB                 'CODIGO DE ENTIDAD (DOSO)       ;N             ;10
        aRegistro(0)("LAHORA") = lcl_LAHORA                     'LAHORA                         ;F
        aRegistro(0)("CUOTAS") = lcl_CUOTAS                     'CUOTAS                         ;N             ;10
        aRegistro(0)("REFERENCIA") = lcl_REFERENCIA             'REFERENCIA DE LA TARJETA       ;N             ;20,0
        aRegistro(0)("VADONDP") = lcl_VADONDP                   'VALOR DE DONACION EN PESOS     ;N             ;14,2
        aRegistro(0)("IDMAEDPTB") = lcl_IDMAEDPTB               'ID DEL PAGO EN TABLA B         ;N             ;10
        aRegistro(0)("LEY20956") = lcl_LEY20956                 'VALOR LEY 20956                ;N             ;14,2
        aRegistro(0)("VAASDP2") = lcl_VAASDP2                   'VALOR DEL ASTO                 ;N             ;14,2
        aRegistro(0)("FEASDP") = lcl_FEASDP                     'FECHA DEL ASIENTO              ;F
        aRegistro(0)("TIDOPA") = lcl_TIDOPA                     'TIPO DE DOCUMENTO PAGO         ;T              ;3
        aRegistro(0)("IDRST") = lcl_IDRST                       'ID DE RESUMEN                  ;N             ;10
        aRegistro(0)("ARCHIRST") = lcl_ARCHIRST                 'ARCHIVO DE RESUMEN             ;T             ;10
        aRegistro(0)("FEEMDO") = lcl_FEEMDO                     'FECHA DEL DOCUMENTO PAGADO     ;F
        aRegistro(0)("NUDOPA") = lcl_NUDOPA                     'NUMERO DEL DOCUMENTO PAGADO    ;T             ;10
        aRegistro(0)("ULTVEN") = lcl_ULTVEN                     'ULTIMA VENCIMIENTO DOCUMENTO   ;F
        aRegistro(0)("FEER") = lcl_FEER                         'FECHA DE RECEPCI=N DOCUMENTO   ;F
        aRegistro(0)("ESTADO") = lcl_ESTADO                     'ESTADO ASIGNACION              ;T              ;1
        aRegistro(0)("ABONADO") = lcl_ABONADO                   'ABONADO                        ;N             ;14,3
        aRegistro(0)("VALOR") = lcl_VALOR                       'VALOR DOCUMENTO                ;N             ;14,3
        aRegistro(0)("NOKOENEDO") = lcl_NOKOENEDO               'NOMBRE DE ENTIDAD AL EDO       ;T             ;30
        aRegistro(0)("NOKOENCE") = lcl_NOKOENCE                 'NOMBRE DE ENTIDAD EMISOR       ;T             ;30
        aRegistro(0)("ANTI") = lcl_ANTI                         'ANTICIPO PAGADO                ;T             ;18
        aRegistro(0)("OTRO") = lcl_OTRO                       'OTROS DOCS. PAGADOS            ;T             ;30
        aRegistro(0).EndEdit()
        ' AcceptChanges marks the row Unchanged, so Datos holds no pending edits that a later
        ' adapter update would send again.
        aRegistro(0).AcceptChanges()

        ' This is the database's affected-row count, which is 0 on failure and may exceed 1 when
        ' the id is not unique in QUERY.
        Return iCantidadRegistros
    End Function

    Public Function Eliminar() As Int32
        Dim oCmd As SqlClient.SqlDataAdapter                        ' Comando para eliminar el registro.
        Dim iCantidadRegistros As Int32                             ' Cantidad de registros afectados.
        Dim aRegistro() As DataRow                                  ' Array de registros, utilizado para actualizar.

        ' The connection must be closed on entry, for the same reason as in Guardar.
        oCon.Open()

        ' Borra de la base de datos.
        oCmd = New SqlClient.SqlDataAdapter("", oCon) With {.DeleteCommand = New SqlClient.SqlCommand("" _
        & "DELETE FROM QUERY" _
        & " WHERE IDMAEDPCE" _
        & " = " & lcl_IDMAEDPCE.ToString _
        & "", oCon)}
        Try
            ' A failure is shown in a message box and reported as 0, and Datos keeps the row.
            iCantidadRegistros = oCmd.DeleteCommand.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox(ex.Message)
            iCantidadRegistros = 0
        End Try

        ' Consulta el registro en la coleccion.
        aRegistro = Datos.Select("IDMAEDPCE" & " = '" & lcl_IDMAEDPCE & "'")

        ' Borra de la colecci=n.
        If iCantidadRegistros > 0 And aRegistro.Length > 0 Then Datos.Rows.Remove(aRegistro(0))
        ' After a DELETE that removed rows, the first row with the current IDMAEDPCE, if Datos
        ' holds one, has been removed from Datos too. lcl_Indice is unchanged, so it now points at
        ' the following row, or one past the end if the deleted row was last. The fields still
        ' hold the deleted values, and other detail rows with the same id remain.
        oCmd.Dispose()
        oCon.Close()
        ' CantidadRegistros is not updated here; call CuentaRegistros to refresh it.
        Return iCantidadRegistros
    End Function

    ' Ejecuta una consulta SQL a la tabla.
    Public Function EjecutaQry(ByVal StringQry As String) As Integer
        ' This runs any statement against the same connection and returns the rows filled or the
        ' rows affected. Errors are shown in a message box and give 0.
        Dim iCantidadRegistros As Integer = 0
        Dim oCmd As SqlClient.SqlDataAdapter
        Dim oParam As System.Data.SqlClient.SqlParameter
        Dim Desicion As String

        ' Agrega los par=metros especificados, a la cadena de conexi=n.
        If lcl_ParametrosConexion <> "" Then
            ' The extra connection parameters are applied once and then cleared, so repeated calls
            ' do not append them twice.
            lcl_ConnectionString += lcl_ParametrosConexion
            lcl_ParametrosConexion = ""
            oCon.ConnectionString = lcl_ConnectionString
        End If
        ' Open throws if oCon is already open, so the connection must be closed between calls.
        oCon.Open()

        ' Instancia el comando.
        oCmd = New SqlClient.SqlDataAdapter("", oCon)

        ' Agrega los par=metros a la consulta.
        For Each oParam In lcl_Parametros
            ' A SqlParameter can belong to only one parameter collection at a time; the end of
            ' this function releases them.
            oCmd.SelectCommand.Parameters.Add(oParam)
        Next

        ' Toma las primeras 6 letras de la consulta.
        Desicion = LCase(Microsoft.VisualBasic.Left(StringQry, 6))
        Select Case Desicion
            Case "select"                       ' Select.
                ' Only this branch uses the select command, which carries the parameters from
                ' Parametros.
                oCmd.SelectCommand.CommandText = StringQry

                ' Limpia el DataTable donde se asignar=n los datos.
                Datos.Rows.Clear()

                ' Intenta ejecutar la consulta.
                Try
                    ' Rows.Clear keeps the existing columns, so Fill adds rows into the current
                    ' schema and appends any new columns. Neither the cursor nor CantidadRegistros
                    ' is updated.
                    iCantidadRegistros = oCmd.Fill(Datos)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

            Case "insert"                       ' Insert.
                ' This is a new command, so the parameters from Parametros are not attached and
                ' any @name in the text has no value.
                oCmd.InsertCommand = New SqlClient.SqlCommand(StringQry, oCon)

                ' Intenta ejecutar la consulta.
                Try
                    iCantidadRegistros = oCmd.InsertCommand.ExecuteNonQuery()
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

            Case "update"                       ' Update.
                ' This is a new command without the parameters from Parametros.
                oCmd.UpdateCommand = New SqlClient.SqlCommand(StringQry, oCon)

                ' Intenta ejecutar la consulta.
                Try
                    iCantidadRegistros = oCmd.UpdateCommand.ExecuteNonQuery()
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

            Case "delete"                       ' Delete.
                ' This is a new command without the parameters from Parametros.
                oCmd.DeleteCommand = New SqlClient.SqlCommand(StringQry, oCon)

                ' Intenta ejecutar la consulta.
                Try
                    iCantidadRegistros = oCmd.DeleteCommand.ExecuteNonQuery()
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
        End Select
        ' The parameters are released, so the next call can add them again. The adapter is
        ' disposed and the connection closed on every path, because each branch catches its own
        ' exceptions.
        oCmd.SelectCommand.Parameters.Clear()
        oCmd.Dispose()
        oCon.Close()
        Return iCantidadRegistros
    End Function

    ' Constructor para la clase.
    Public Sub New()
        ' Field initialisers run before this body, so lcl_ConnectionString already holds sConexion
        ' here. The builder's string is used only when that is empty, and then both of its keys
        ' are empty.
        Dim oConBuilder As New OleDb.OleDbConnectionStringBuilder With {
            .DataSource = lcl_DireccionDatos,
            .Provider = lcl_ProveedorDeDatos
        }
        If lcl_ConnectionString = "" Then
            lcl_ConnectionString = oConBuilder.ConnectionString
        End If
        ' oCon always receives a connection string, even an empty one, so ConnectionString must be
        ' set before any query when sConexion is empty.
        oCon.ConnectionString = lcl_ConnectionString
    End Sub

    ''' <summary>
    ''' This loads into Datos the payments of company '01' received at branch Sucursal whose FEEMDP
    ''' falls from FechaInicial to FechaFinal, both ends included. It returns one row per payment
    ''' detail, together with the paid document and entity names.
    ''' </summary>
    Sub RecargaDatosTabla()
        ' Agrega los par=metros especificados, a la cadena de conexi=n.
        If lcl_ParametrosConexion <> "" Then
            ' The connection parameters are applied once and then cleared, the same rule as in
            ' EjecutaQry.
            lcl_ConnectionString += lcl_ParametrosConexion
            lcl_ParametrosConexion = ""
            oCon.ConnectionString = lcl_ConnectionString
        End If

        Dim oCmd As SqlClient.SqlDataAdapter    ' Variable de conexi=n con la base de datos.
        Dim sCmd As String
        Dim FechaInicialStr As String
        Dim FechaFinalStr As String

        ' The date is built as an ODBC escape from its parts, so the machine's date format does
        ' not affect it. Month 3 and day 5 become "03" and "05". Any time of day in FechaInicial
        ' is dropped.
        FechaInicialStr = "{d '" + lcl_FechaInicial.Year.ToString + "-" + Format(lcl_FechaInicial.Month, "00") + "-" + Format(lcl_FechaInicial.Day, "00") + "'}"
        ' FechaFinal also loses its time, and the query compares it against a DATE variable.
        FechaFinalStr = "{d '" + lcl_FechaFinal.Year.ToString + "-" + Format(lcl_FechaFinal.Month, "00") + "-" + Format(lcl_FechaFinal.Day, "00") + "'}"


        ' Only the column list is built here. The next statement wraps this text in the full
        ' query, so this assignment must come first.
        sCmd = "CE.IDMAEDPCE, CE.EMPRESA, CE.TIDP, CE.NUDP, CE.ENDP, CE.EMDP, CE.SUEMDP, CE.CUDP, " _
                & "CE.NUCUDP, CE.FEEMDP, CE.FEVEDP, CE.MODP, CE.TIMODP, CE.TAMODP, CE.VADP, " _
                & "CE.VAABDP, CE.VAASDP, CE.VAVUDP, CE.ESASDP, CE.ESPGDP, CE.SUREDP, CE.CJREDP, " _
                & "CE.KOFUDP, CE.KOTNDP, CE.SUTNDP, CE.NUTRANSMI, CE.NUCOCO, CE.KOTU, CE.REFANTI, " _
                & "CE.DOCUENANTI, CE.IMDP, CE.NULICO, CE.PERIODO, CE.TUVOPROTES, CE.FECHAPROTE, " _
                & "CE.RESUMEN, CE.KOENDOSO, CE.NOENDOSO, CE.NUVISA, CE.KOVISADOR, CE.ARCHIRSD, " _
                & "COALESCE(CE.IDRSD,1) AS IDRSD, " _
                & "CE.HORAGRAB, CE.LAHORA, CE.CUOTAS, CE.REFERENCIA, CE.VADONDP, " _
                & "CE.IDMAEDPTB, CE.LEY20956,"

        'SEGUNDA PARTE
        sCmd = _
        "DECLARE @FINI AS DATE " & _
        "DECLARE @FFIN AS DATE " & _
        "DECLARE @SUC VARCHAR(3) " & _
        "SET @SUC = @SUCURSAL " & _
        "SET @FINI=" & FechaInicialStr & " " & _
        "SET @FFIN=" & FechaFinalStr & " " & _
        "SELECT " & _
        sCmd & _
        "CD.VAASDP AS VAASDP2,CD.FEASDP,CD.TIDOPA,CD.IDRST,CD.ARCHIRST," & _
        "PAS.FEEMDO,PAS.NUDO AS NUDOPA,PAS.FEULVEDO AS ULTVEN ,PAS.FEER, " & _
        "PAS.ESPGDO AS ESTADO, PAS.VAABDO AS ABONADO, PAS.VABRDO AS VALOR ," & _
        "( SELECT TOP 1 EN.NOKOEN FROM MAEEN AS EN WITH (NOLOCK) " & _
        "WHERE EN.KOEN=PAS.ENDO AND EN.SUEN=PAS.SUENDO ) AS NOKOENEDO," & _
        "( SELECT TOP 1 EN.NOKOEN FROM MAEEN AS EN WITH (NOLOCK) " & _
        "WHERE EN.KOEN=CE.ENDP AND EN.TIPOSUC='P' ) AS NOKOENCE," & _
        "EDO.TIDO AS ANTI," & _
        "CAST(( CASE " & _
        " WHEN CD.TIDOPA IN " & _
        " ('ATB','CHV','CPV','CRV','DEP','EFV','LTV','PAV','RBV','RGV','RIV','TJV','VUE','ATB','CHV','DEP','LTV','PAV','blc','fcc','fct','fdc','ltc','ncv','ncx','ncz','nev','CHC','CPC','CRC','EFC','LTC','PAC','PTB','RBC','RGC','RIC','TJC','CHC','LTC','PTB','blv','bsv','blx','fcv','fdb','fdv','fdx','fdz','fev','fvl','fvt','fvx','fxv','fvx','fyv','ltv','ncc','CBA')  " & _
        "THEN COALESCE(" & _
        " ( SELECT PAC.ENDP FROM MAEDPCE AS PAC WITH (NOLOCK) WHERE CD.ARCHIRST='MAEDPCE' AND CD.IDRST=PAC.IDMAEDPCE )" & _
        ",'PAGO_NOEXISTE' )  " & _
        "WHEN CD.TIDOPA IN ('GDV','GDD','FCV','FDV','BLV','BLX','NCV','NVV','BSV','COV','FEV','FVX','FXV','FYV','FVZ','GRC','GRD','FCC','FDC','BLC','NCC','OCC','FCT','FVT','FDB','NCB','NCX','RGA','RIN') " & _
        "THEN COALESCE(" & _
        " ( SELECT PAV.ENDO FROM MAEEDO  AS PAV WITH (NOLOCK) WHERE CD.ARCHIRST='MAEEDO' AND CD.IDRST=PAV.IDMAEEDO  )" & _
        ",'DOCU_NOEXISTE' )  " & _
        "ELSE 'ANTICIPO'  END ) AS CHAR(13)) AS OTRO " & _
        " FROM MAEDPCE AS CE WITH ( NOLOCK ) " & _
        " LEFT JOIN MAEDPCD AS CD  WITH ( NOLOCK ) ON CD.IDMAEDPCE=CE.IDMAEDPCE " & _
        " LEFT JOIN MAEEDO  AS EDO WITH ( NOLOCK ) ON CE.DOCUENANTI=EDO.TIDO+EDO.NUDO AND EDO.EMPRESA='01' " & _
        " LEFT JOIN MAEEDO  AS PAS WITH ( NOLOCK ) ON CD.ARCHIRST='MAEEDO' AND CD.IDRST=PAS.IDMAEEDO AND PAS.EMPRESA='01' " & _
        " WHERE CE.EMPRESA='01' " & _
        " AND ( CE.TIDP IN ('CHV','EFV','TJV','LTV','PAV','ncv','ncx','fcc','fdc','CPV','DEP','CRV','ATB') OR ( CE.TIDP='EFC' AND CD.TIDOPA IN ('NCV','NCX','RGA') ) ) " & _
        "AND CE.FEEMDP BETWEEN @FINI AND @FFIN AND CE.SUREDP = @SUC " & _
        " AND CE.KOTU = '1' AND CE.TIMODP='N' " & _
        " AND NOT ( CE.TIDP='fcc' AND EXISTS ( SELECT XX.TIDOPA " & _
        " FROM MAEDPCD XX WITH ( NOLOCK ) " & _
        " WHERE XX.TIDOPA=CE.TIDP AND XX.IDRST=CE.IDMAEDPCE AND XX.TIDOPA='NCC' ) ) " & _
        " ORDER BY CE.EMPRESA,CE.TIDP,CE.NUDP,CE.ENDP "

        ' The LEFT JOIN to MAEDPCD yields one row per detail line, so an IDMAEDPCE repeats for
        ' each document it settled. A payment with no details still appears once, with the detail
        ' columns null. EFC payments appear only through detail rows whose TIDOPA is NCV, NCX or
        ' RGA. Only rows with KOTU '1' and TIMODP 'N' are loaded.
        oCmd = New SqlClient.SqlDataAdapter(sCmd, oCon)
        ' The branch goes in as a parameter and a Nothing value is sent as an empty string. An
        ' empty branch matches no rows, so Datos ends up empty.
        oCmd.SelectCommand.Parameters.AddWithValue("@SUCURSAL", If(lcl_Sucursal, ""))
        ' Each attempt may run for up to 600 seconds, which is 10 minutes, before it counts as
        ' failed.
        oCmd.SelectCommand.CommandTimeout = 600
        ' Limpia el objeto Datatable.
        Datos.Clear()
        ' Fill never returns a negative count, so -1 can only mean that no attempt has succeeded
        ' yet.
        lcl_CantidadRegistros = -1
        Dim iIntentos As Integer = 0
        ' Intenta la conexi=n con la base de datos varias veces
        ' hasta que responda
        While lcl_CantidadRegistros = -1
            Try
                ' Fill opens the closed connection itself and closes it again when done. oCon does
                ' not need to be opened before this.
                lcl_CantidadRegistros = oCmd.Fill(Datos)
            Catch ex As Exception
                lcl_CantidadRegistros = -1
                ' After three failed attempts the error is shown and Datos stays empty.
                iIntentos += 1
                If iIntentos = 3 Then
                    MsgBox(ex.Message)
                    lcl_CantidadRegistros = 0
                End If
                ' DoEvents keeps the window responsive between attempts.
                Application.DoEvents()
            End Try
        End While
        oCmd.Dispose()
        oCon.Close()
        ' The cursor is set to the first row but CargaDatos is not called, so the properties keep
        ' the values from before the reload until a Move call or Indice loads a row.
        If Datos.Rows.Count > 0 Then
            lcl_Indice = 0
        Else
            lcl_Indice = -1
        End If

    End Sub

    Sub CuentaRegistros()
        ' Call this after EjecutaQry or Eliminar change Datos, so that CantidadRegistros and the
        ' Indice check match the real row count.
        lcl_CantidadRegistros = Datos.Rows.Count
    End Sub

    Private Function CorrigeDecimal(ByVal vOriginal As String) As String
        Dim vNuevo As String = ""
        Dim DecPoint As String
        ' The separator comes from the application culture, which is also the culture that
        ' implicit number-to-string conversion uses. That keeps the replace in step with how the
        ' number was formatted.
        DecPoint = My.Application.Culture.NumberFormat.NumberDecimalSeparator
        If DecPoint <> "." Then
            vNuevo = Replace(vOriginal, DecPoint, ".")
        Else
            vNuevo = vOriginal
        End If
        Return vNuevo
    End Function
    Private Function CorrigeDecimal(ByVal vOriginal As Single) As String
        Dim vNuevo As String = ""
        Dim DecPoint As String
        DecPoint = My.Application.Culture.NumberFormat.NumberDecimalSeparator
        If DecPoint <> "." Then
            vNuevo = vOriginal
            vNuevo = Replace(vNuevo, DecPoint, ".")
        Else
            vNuevo = vOriginal
        End If
        Return vNuevo
    End Function
    Private Function CorrigeDecimal(ByVal vOriginal As Double) As String
        Dim vNuevo As String = ""
        Dim DecPoint As String
        DecPoint = My.Application.Culture.NumberFormat.NumberDecimalSeparator
        If DecPoint <> "." Then
            ' The implicit conversion formats the number in the current culture with no thousands
            ' grouping, so only the decimal separator needs replacing. For example, 1234,56
            ' becomes "1234.56".
            vNuevo = vOriginal
            vNuevo = Replace(vNuevo, DecPoint, ".")
        Else
            ' When the culture already uses ".", the culture's own formatting is returned
            ' unchanged.
            vNuevo = vOriginal
        End If
        Return vNuevo
    End Function

End Class

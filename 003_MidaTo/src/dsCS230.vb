''' <summary>
''' A typed DataSet that holds one table, sp_CostProfit, with seven columns per product: ID, name,
''' quantity, sales amount, average cost, profit and unit. The outer class builds or rebuilds that
''' table's schema and keeps a reference to it in tablesp_CostProfit. The nested table class keeps
''' references to its DataColumn objects, and the row class reads and writes cells through those
''' column references. Every path that builds or replaces tables (the constructors, Clone,
''' ReadXmlSerializable, removal from Tables) must end with InitVars so that these references point
''' at the live table and columns. Row events are raised again as typed events carrying a
''' sp_CostProfitRowChangeEvent.
''' </summary>
<Serializable(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Diagnostics.DebuggerStepThrough(), _
 System.ComponentModel.ToolboxItem(True)> _
Public Class dsCS230
    Inherits System.Data.DataSet

    ''' <summary>
    ''' Reference to the table named "sp_CostProfit" in Tables; InitVars resets it, and it is
    ''' Nothing when no such table exists.
    ''' </summary>
    Private tablesp_CostProfit As sp_CostProfitDataTable

    ''' <summary>
    ''' Builds the default schema, then subscribes SchemaChanged to both collections so that
    ''' removing a table or relation refreshes the table and column references.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitClass()

        Dim schemaChangedHandler As New System.ComponentModel.CollectionChangeEventHandler(AddressOf SchemaChanged)
        AddHandler Me.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub

    ''' <summary>
    ''' Serialization constructor: when the stream carries an XmlSchema string, the schema is
    ''' rebuilt from it; otherwise the default schema from InitClass is used. In both cases the data
    ''' is loaded afterwards by GetSerializationData.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
        ByVal context As System.Runtime.Serialization.StreamingContext)
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)), String)
        ' A null schema string selects the default-schema branch.
        If Not strSchema Is Nothing Then
            Dim ds As New DataSet()
            ds.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
            ' Only the table named sp_CostProfit is wrapped in the typed class. It is added before
            ' Merge so that Merge matches it by name and fills it, instead of adding a plain
            ' DataTable.
            If Not ds.Tables("sp_CostProfit") Is Nothing Then
                ' The wrapping constructor copies table-level settings only; the columns arrive
                ' through the Merge below.
                Me.Tables.Add(New sp_CostProfitDataTable(ds.Tables("sp_CostProfit")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' preserveChanges False with MissingSchemaAction.Add brings in the columns, any other
            ' tables and the relations from the parsed schema.
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            ' Must run after Merge, because the typed table has no columns until then and the
            ' column references would stay Nothing.
            Me.InitVars()
        Else
            Me.InitClass()
        End If
        ' Fills the schema set up above with the serialized data.
        Me.GetSerializationData(info, context)
        schemaChangedHandler = New System.ComponentModel.CollectionChangeEventHandler(AddressOf SchemaChanged)
        AddHandler Me.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub

    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
  Public ReadOnly Property sp_CostProfit() As sp_CostProfitDataTable
        Get
            ' Can return Nothing after the table is removed, because SchemaChanged then reruns
            ' InitVars.
            Return Me.tablesp_CostProfit
        End Get
    End Property

    ''' <summary>
    ''' InitVars points the clone's table and column references at the clone's own table.
    ''' </summary>
    Public Overrides Function Clone() As System.Data.DataSet
        Dim cln As dsCS230 = CType(MyBase.Clone, dsCS230)
        cln.InitVars()
        Return cln
    End Function

    ''' <summary>
    ''' Returning False keeps tables out of the default serialization; the serialization constructor
    ''' takes the schema from the XmlSchema entry instead.
    ''' </summary>
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Relations are kept out of default serialization the same way as tables.
    ''' </summary>
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Reset clears the existing tables first, then the same wrap, Merge and InitVars sequence as
    ''' the serialization constructor runs on whatever the reader holds. If the XML has no
    ''' sp_CostProfit table, the table reference ends up Nothing.
    ''' </summary>
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As System.Xml.XmlReader)
        Me.Reset()
        Dim ds As New DataSet
        ds.ReadXml(reader)
        If Not ds.Tables("sp_CostProfit") Is Nothing Then
            Me.Tables.Add(New sp_CostProfitDataTable(ds.Tables("sp_CostProfit")))
        End If
        Me.DataSetName = ds.DataSetName
        Me.Prefix = ds.Prefix
        Me.Namespace = ds.Namespace
        Me.Locale = ds.Locale
        Me.CaseSensitive = ds.CaseSensitive
        Me.EnforceConstraints = ds.EnforceConstraints
        Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
        Me.InitVars()
    End Sub

    ''' <summary>
    ''' Writes the current schema to memory and parses it back as an XmlSchema object.
    ''' </summary>
    Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
        Dim stream As New System.IO.MemoryStream()
        Me.WriteXmlSchema(New System.Xml.XmlTextWriter(stream, Nothing))
        ' Rewinds the stream; otherwise the reader would start at the end and find no schema.
        stream.Position = 0
        Return System.Xml.Schema.XmlSchema.Read(New System.Xml.XmlTextReader(stream), Nothing)
    End Function

    ''' <summary>
    ''' Looks the table up again by name, then refreshes its column references.
    ''' </summary>
    Friend Sub InitVars()
        ' The Tables indexer gives Nothing for a missing name. A table with that name that is not
        ' of the typed class would make CType throw InvalidCastException.
        Me.tablesp_CostProfit = CType(Me.Tables("sp_CostProfit"), sp_CostProfitDataTable)
        If Not Me.tablesp_CostProfit Is Nothing Then
            Me.tablesp_CostProfit.InitVars()
        End If
    End Sub

    ''' <summary>
    ''' Default schema: zh-TW locale, case-insensitive comparisons, constraints enforced, and a new
    ''' typed table whose constructor adds the seven columns.
    ''' </summary>
    Private Sub InitClass()
        Me.DataSetName = "dsCS230"
        Me.Prefix = ""
        Me.Namespace = "http://www.tempuri.org/dsCS230.xsd"
        Me.Locale = New System.Globalization.CultureInfo("zh-TW")
        Me.CaseSensitive = False
        Me.EnforceConstraints = True
        Me.tablesp_CostProfit = New sp_CostProfitDataTable()
        Me.Tables.Add(Me.tablesp_CostProfit)
    End Sub

    ''' <summary>
    ''' Follows the ShouldSerialize naming pattern, so designer serialization skips the
    ''' sp_CostProfit property.
    ''' </summary>
    Private Function ShouldSerializesp_CostProfit() As Boolean
        Return False
    End Function

    ' <summary>
    ' 發生於集合中的數據表或關聯已變更時。
    ' </summary>
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        ' Only removals refresh the references. A table later added under the name sp_CostProfit
        ' is not picked up until InitVars runs by another path.
        If e.Action = System.ComponentModel.CollectionChangeAction.Remove Then
            Me.InitVars()
        End If
    End Sub
    ''' <summary>
    ''' Typed table. Its column fields are set either by InitClass when the schema is new, or by
    ''' InitVars when the columns already exist and are looked up by name.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Public Class sp_CostProfitDataTable
        Inherits DataTable
        Implements System.Collections.IEnumerable

        ''' <summary>
        ''' Column references; each is Nothing until InitClass or InitVars runs, or when InitVars
        ''' finds no column with that name.
        ''' </summary>
        Private columnProductID As DataColumn

        Private columnProductName As DataColumn

        Private columnSumQTY As DataColumn

        Private columnSumSaleAMT As DataColumn

        Private columnSumAvgCost As DataColumn

        Private columnProfit As DataColumn

        Private columnUnit As DataColumn

        Friend Sub New()
            MyBase.New("sp_CostProfit")
            Me.InitClass()
        End Sub

        ''' <summary>
        ''' Takes settings from a table parsed from a schema but adds no columns. CaseSensitive,
        ''' Locale and Namespace are copied only when the source differs from its DataSet. For
        ''' example, a table whose locale is "zh-TW" inside a "zh-TW" DataSet is left alone and
        ''' keeps following its own DataSet. The source table must belong to a DataSet.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table.TableName)
            If table.CaseSensitive <> table.DataSet.CaseSensitive Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If table.Locale.ToString() <> table.DataSet.Locale.ToString() Then
                Me.Locale = table.Locale
            End If
            If table.Namespace <> table.DataSet.Namespace Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
            Me.DisplayExpression = table.DisplayExpression
        End Sub

        ''' <summary>
        ''' Rows.Count also counts rows marked Deleted that have not yet been accepted.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
            Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        Friend ReadOnly Property ProductIDColumn() As DataColumn
            Get
                Return Me.columnProductID
            End Get
        End Property

        Friend ReadOnly Property ProductNameColumn() As DataColumn
            Get
                Return Me.columnProductName
            End Get
        End Property

        Friend ReadOnly Property SumQTYColumn() As DataColumn
            Get
                Return Me.columnSumQTY
            End Get
        End Property

        Friend ReadOnly Property SumSaleAMTColumn() As DataColumn
            Get
                Return Me.columnSumSaleAMT
            End Get
        End Property

        Friend ReadOnly Property SumAvgCostColumn() As DataColumn
            Get
                Return Me.columnSumAvgCost
            End Get
        End Property

        Friend ReadOnly Property ProfitColumn() As DataColumn
            Get
                Return Me.columnProfit
            End Get
        End Property

        Friend ReadOnly Property UnitColumn() As DataColumn
            Get
                Return Me.columnUnit
            End Get
        End Property

        ''' <summary>
        ''' Casts the row at this position; an index out of range throws from Rows.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As sp_CostProfitRow
            Get
                Return CType(Me.Rows(index), sp_CostProfitRow)
            End Get
        End Property

        Public Event sp_CostProfitRowChanging As sp_CostProfitRowChangeEventHandler

        Public Event sp_CostProfitRowDeleting As sp_CostProfitRowChangeEventHandler

        Public Event sp_CostProfitRowDeleted As sp_CostProfitRowChangeEventHandler

        Public Event sp_CostProfitRowChanged As sp_CostProfitRowChangeEventHandler

        ''' <summary>
        ''' The row must come from this table's Newsp_CostProfitRow.
        ''' </summary>
        Public Sub Addsp_CostProfitRow(ByVal row As sp_CostProfitRow)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' ItemArray assigns values by position, so the array order must match the column order in
        ''' InitClass. For example, ("P1", "Bolt", 10, 500, 30, 200, "pcs") puts 10 in SumQTY and
        ''' 200 in Profit. The read-only decimal columns can be filled here because the row is not
        ''' yet in the table.
        ''' </summary>
        Public Function Addsp_CostProfitRow(ByVal ProductID As String, ByVal ProductName As String, ByVal SumQTY As Decimal, ByVal SumSaleAMT As Decimal, ByVal SumAvgCost As Decimal, ByVal Profit As Decimal, ByVal Unit As String) As sp_CostProfitRow
            Dim rowsp_CostProfitRow As sp_CostProfitRow = CType(Me.NewRow, sp_CostProfitRow)
            rowsp_CostProfitRow.ItemArray = New Object() {ProductID, ProductName, SumQTY, SumSaleAMT, SumAvgCost, Profit, Unit}
            Me.Rows.Add(rowsp_CostProfitRow)
            Return rowsp_CostProfitRow
        End Function

        ''' <summary>
        ''' Yields the untyped DataRow objects, so callers cast each item to sp_CostProfitRow.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator
        End Function

        ''' <summary>
        ''' After the base copy, InitVars points the column references at the clone's own columns.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As sp_CostProfitDataTable = CType(MyBase.Clone, sp_CostProfitDataTable)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Lets the base Clone create this typed class instead of a plain DataTable, so the CType
        ''' in Clone succeeds.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New sp_CostProfitDataTable()
        End Function

        Friend Sub InitVars()
            Me.columnProductID = MyBase.Columns("ProductID")
            Me.columnProductName = MyBase.Columns("ProductName")
            Me.columnSumQTY = MyBase.Columns("SumQTY")
            Me.columnSumSaleAMT = MyBase.Columns("SumSaleAMT")
            Me.columnSumAvgCost = MyBase.Columns("SumAvgCost")
            Me.columnProfit = MyBase.Columns("Profit")
            Me.columnUnit = MyBase.Columns("Unit")
        End Sub

        ''' <summary>
        ''' Column order here sets the ItemArray order used by Addsp_CostProfitRow.
        ''' </summary>
        Private Sub InitClass()
            Me.columnProductID = New DataColumn("ProductID", GetType(String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnProductID)
            Me.columnProductName = New DataColumn("ProductName", GetType(String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnProductName)
            Me.columnSumQTY = New DataColumn("SumQTY", GetType(Decimal), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSumQTY)
            Me.columnSumSaleAMT = New DataColumn("SumSaleAMT", GetType(Decimal), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSumSaleAMT)
            Me.columnSumAvgCost = New DataColumn("SumAvgCost", GetType(Decimal), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSumAvgCost)
            Me.columnProfit = New DataColumn("Profit", GetType(Decimal), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnProfit)
            Me.columnUnit = New DataColumn("Unit", GetType(String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnUnit)
            ' ProductID and ProductName must be set before a row is added; otherwise Rows.Add
            ' throws NoNullAllowedException.
            Me.columnProductID.AllowDBNull = False
            Me.columnProductName.AllowDBNull = False
            ' Once a row is in the table, these four columns reject changes, including changes
            ' made through the typed setters and the SetXxxNull methods.
            Me.columnSumQTY.ReadOnly = True
            Me.columnSumSaleAMT.ReadOnly = True
            Me.columnSumAvgCost.ReadOnly = True
            Me.columnProfit.ReadOnly = True
        End Sub

        Public Function Newsp_CostProfitRow() As sp_CostProfitRow
            Return CType(Me.NewRow, sp_CostProfitRow)
        End Function

        ''' <summary>
        ''' Makes NewRow produce sp_CostProfitRow, which the casts in this class and in the events
        ''' depend on.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New sp_CostProfitRow(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(sp_CostProfitRow)
        End Function

        ''' <summary>
        ''' The base handler runs first, then the typed event is raised with the same row and
        ''' action; the row events below follow the same pattern.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent sp_CostProfitRowChanged(Me, New sp_CostProfitRowChangeEvent(CType(e.Row, sp_CostProfitRow), e.Action))
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent sp_CostProfitRowChanging(Me, New sp_CostProfitRowChangeEvent(CType(e.Row, sp_CostProfitRow), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent sp_CostProfitRowDeleted(Me, New sp_CostProfitRowChangeEvent(CType(e.Row, sp_CostProfitRow), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent sp_CostProfitRowDeleting(Me, New sp_CostProfitRowChangeEvent(CType(e.Row, sp_CostProfitRow), e.Action))
        End Sub

        ''' <summary>
        ''' Rows.Remove takes the row out at once instead of marking it Deleted, so the removal is
        ''' not kept as a pending change.
        ''' </summary>
        Public Sub Removesp_CostProfitRow(ByVal row As sp_CostProfitRow)
            Me.Rows.Remove(row)
        End Sub
    End Class

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Class sp_CostProfitRow
        Inherits DataRow

        ''' <summary>
        ''' Owning table, captured once when the row is built and used to reach the column
        ''' references.
        ''' </summary>
        Private tablesp_CostProfit As sp_CostProfitDataTable

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            ' The row builder has already attached the row to its table, so Me.Table is set here.
            Me.tablesp_CostProfit = CType(Me.Table, sp_CostProfitDataTable)
        End Sub

        ''' <summary>
        ''' Unlike the nullable columns, the getter has no DBNull guard, because this column does
        ''' not allow nulls for rows in the table.
        ''' </summary>
        Public Property ProductID() As String
            Get
                Return CType(Me(Me.tablesp_CostProfit.ProductIDColumn), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.tablesp_CostProfit.ProductIDColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Same non-null column rule as ProductID.
        ''' </summary>
        Public Property ProductName() As String
            Get
                Return CType(Me(Me.tablesp_CostProfit.ProductNameColumn), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.tablesp_CostProfit.ProductNameColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' A DBNull cell makes CType throw InvalidCastException, which is rethrown as
        ''' StrongTypingException; check IsSumQTYNull first. The setter throws once the row is in
        ''' the table, because the column is read-only.
        ''' </summary>
        Public Property SumQTY() As Decimal
            Get
                Try
                    Return CType(Me(Me.tablesp_CostProfit.SumQTYColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("無法取得值，因為它是 DBNull。", e)
                End Try
            End Get
            Set(ByVal Value As Decimal)
                Me(Me.tablesp_CostProfit.SumQTYColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' DBNull and read-only rules are the same as for SumQTY.
        ''' </summary>
        Public Property SumSaleAMT() As Decimal
            Get
                Try
                    Return CType(Me(Me.tablesp_CostProfit.SumSaleAMTColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("無法取得值，因為它是 DBNull。", e)
                End Try
            End Get
            Set(ByVal Value As Decimal)
                Me(Me.tablesp_CostProfit.SumSaleAMTColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' DBNull and read-only rules are the same as for SumQTY.
        ''' </summary>
        Public Property SumAvgCost() As Decimal
            Get
                Try
                    Return CType(Me(Me.tablesp_CostProfit.SumAvgCostColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("無法取得值，因為它是 DBNull。", e)
                End Try
            End Get
            Set(ByVal Value As Decimal)
                Me(Me.tablesp_CostProfit.SumAvgCostColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' DBNull and read-only rules are the same as for SumQTY.
        ''' </summary>
        Public Property Profit() As Decimal
            Get
                Try
                    Return CType(Me(Me.tablesp_CostProfit.ProfitColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("無法取得值，因為它是 DBNull。", e)
                End Try
            End Get
            Set(ByVal Value As Decimal)
                Me(Me.tablesp_CostProfit.ProfitColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Nullable and writable at any time; a DBNull cell raises StrongTypingException from the
        ''' getter.
        ''' </summary>
        Public Property Unit() As String
            Get
                Try
                    Return CType(Me(Me.tablesp_CostProfit.UnitColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("無法取得值，因為它是 DBNull。", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tablesp_CostProfit.UnitColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Lets callers test for DBNull before calling the SumQTY getter, which would otherwise
        ''' throw.
        ''' </summary>
        Public Function IsSumQTYNull() As Boolean
            Return Me.IsNull(Me.tablesp_CostProfit.SumQTYColumn)
        End Function

        ''' <summary>
        ''' Assigns DBNull; like the setter, it fails once the row is in the table.
        ''' </summary>
        Public Sub SetSumQTYNull()
            Me(Me.tablesp_CostProfit.SumQTYColumn) = System.Convert.DBNull
        End Sub

        Public Function IsSumSaleAMTNull() As Boolean
            Return Me.IsNull(Me.tablesp_CostProfit.SumSaleAMTColumn)
        End Function

        Public Sub SetSumSaleAMTNull()
            Me(Me.tablesp_CostProfit.SumSaleAMTColumn) = System.Convert.DBNull
        End Sub

        Public Function IsSumAvgCostNull() As Boolean
            Return Me.IsNull(Me.tablesp_CostProfit.SumAvgCostColumn)
        End Function

        Public Sub SetSumAvgCostNull()
            Me(Me.tablesp_CostProfit.SumAvgCostColumn) = System.Convert.DBNull
        End Sub

        Public Function IsProfitNull() As Boolean
            Return Me.IsNull(Me.tablesp_CostProfit.ProfitColumn)
        End Function

        Public Sub SetProfitNull()
            Me(Me.tablesp_CostProfit.ProfitColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Lets callers test for DBNull before reading Unit.
        ''' </summary>
        Public Function IsUnitNull() As Boolean
            Return Me.IsNull(Me.tablesp_CostProfit.UnitColumn)
        End Function

        Public Sub SetUnitNull()
            Me(Me.tablesp_CostProfit.UnitColumn) = System.Convert.DBNull
        End Sub
    End Class

    ''' <summary>
    ''' Event arguments for the typed row events; they hold the row and action given at construction
    ''' and expose them read-only.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Public Class sp_CostProfitRowChangeEvent
        Inherits EventArgs

        Private eventRow As sp_CostProfitRow

        Private eventAction As DataRowAction

        Public Sub New(ByVal row As sp_CostProfitRow, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As sp_CostProfitRow
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Signature shared by all four typed row events of sp_CostProfitDataTable.
    ''' </summary>
    Public Delegate Sub sp_CostProfitRowChangeEventHandler(ByVal sender As Object, ByVal e As sp_CostProfitRowChangeEvent)

End Class

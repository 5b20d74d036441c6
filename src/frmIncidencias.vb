' Keeps a list of incidents linked to map features. Open incidents come from the INCIDENCIAS table
' and closed ones from HISTORICO, and both are shown in the same grid. The user can edit text
' fields, close an incident, import rows from a spreadsheet and publish the joined incident
' geometry as KML. Each load rebuilds the shared DS dataset, and the adapter held in carga is what
' later sends edits and deletions, so saving and closing need CargarGrid to have loaded the open
' view last. Closing copies the current row into HISTORICO through the GeoMedia document's
' connection at index 2 and then deletes it from INCIDENCIAS.
Imports System.Data.OleDb
Imports Intergraph.GeoMedia
Imports Intergraph.GeoMedia.GeoMedia



''' <summary>
''' Lets COM callers create the class under the ProgId given here.
''' </summary>
<System.Runtime.InteropServices.ProgId("GeoMediaCommand.FormCrear")> _
Public Class frmIncidencias

    ''' <summary>
    ''' Load replaces this instance with the map view of the last MapWindow found. The instance
    ''' created here stays only when the application has no map window.
    ''' </summary>
    Dim GMMapView1 As MapviewLib.GMMapView = New MapviewLib.GMMapView
    Dim GMMapView2 As MapviewLib.GMMapView = New MapviewLib.GMMapView
    ''' <summary>
    ''' Filled in Load with the application's window collection and read again by BtnKML_Click when
    ''' it looks for a map view.
    ''' </summary>
    Dim objwnds As Windows = Nothing
    Dim Selected As Object
    Dim oConn As PClient.Connection
    ''' <summary>
    ''' Rebuilt by every load, so it holds either INCIDENCIAS or HISTORICO and never both. The save
    ''' and edit handlers rely on this when they check which table is present.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Adapter from the most recent CargarGrid call. Its command builder generates the UPDATE and
    ''' DELETE statements that the save and close handlers send to INCIDENCIAS. It can only do that
    ''' when the SELECT returns the table's key column.
    ''' </summary>
    Dim carga As OleDbDataAdapter
    Dim CargaCerradas As OleDbDataAdapter
    Dim objOP As PClient.OriginatingPipe
    Dim mapWind As MapWindow
    ''' <summary>
    ''' Set up and run by BtnKML_Click. As a field, one service object is reused across exports.
    ''' </summary>
    Dim sKML As Intergraph.GeoMedia.PView.PublishToCanvasService = New Intergraph.GeoMedia.PView.PublishToCanvasService


    ''' <summary>
    ''' Takes the view of the last map window and enables creation only when some feature is
    ''' selected. With exactly one selected feature, it sets objCrearRS and NInternoSeleccionado
    ''' from that feature's recordset.
    ''' </summary>
    Sub frmIncidencias_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        objwnds = gobjGeoApp.Windows
        For i = 1 To objwnds.Count
            If objwnds.Item(i).Type = "MapWindow" Then
                GMMapView1 = objwnds.Item(i).MapView
            End If
        Next i

        ' Two or more selected features still enable creation. In that case the block below is
        ' skipped, so NInternoSeleccionado keeps whatever value it had before.
        If GMMapView1.MapViewSelectedObjects.Count <> 0 Then
            BtnCrearInc.Enabled = True
        Else
            BtnCrearInc.Enabled = False
        End If
        BtnGuardarCambios.Enabled = False

        If GMMapView1.MapViewSelectedObjects.Count = 1 Then
            Selected = GMMapView1.MapViewSelectedObjects.Item(1)
            objCrearRS = Selected.Recordset
            NInternoSeleccionado = objCrearRS.GFields("NINTERNO").Value
        End If

        ' If this changes the radio state, RadioBtnAbiertas_CheckedChanged already loads the grid.
        ' The explicit call below covers the case where the button was already checked.
        RadioBtnAbiertas.Checked = True

        CargarGrid(True)
    End Sub


    Sub CargarGrid(ByVal todos As Boolean)
        Dim cnn As OleDbConnection
        cnn = New OleDbConnection("PROVIDER = MICROSOFT.ACE.OLEDB.12.0;" & "DATA SOURCE = C:\GestorDeIncidencias\BBDD\Incidencias.mdb")
        Dim objOleDBCommand As OleDbCommand

        objOleDBCommand = cnn.CreateCommand()
        If todos = True Then
            objOleDBCommand.CommandText = "SELECT * FROM INCIDENCIAS"
            ' Resetting the picker returns it to the current date, so a later filter starts from
            ' today until the user picks another day.
            DTPickerFiltrar.ResetText()
        Else
            ' OleDb binds "?" placeholders by position, so only the order of Parameters matters,
            ' not the name given. Value.Date drops the time, so a picker at 10:30 becomes midnight
            ' as a whole OADate day number, and incidents started earlier that same day still
            ' match.
            objOleDBCommand.CommandText = "SELECT * FROM INCIDENCIAS WHERE FECHAINICIO >= ?"
            objOleDBCommand.Parameters.AddWithValue("@FECHAINICIO", DTPickerFiltrar.Value.Date.ToOADate())
        End If
        cnn.Open()


        carga = New OleDbDataAdapter(objOleDBCommand)
        ' The builder attaches itself to carga and supplies the write commands only when
        ' carga.Update runs. No further reference to it is needed.
        Dim CommandBuilderInc As New OleDbCommandBuilder(carga)

        ' A new dataset throws away any unsaved grid edits and whichever table was loaded before.
        DS = New DataSet
        carga.SelectCommand.Connection = cnn
        ' Fill leaves an already open connection open, so it is closed explicitly below.
        carga.Fill(DS, "INCIDENCIAS")

        ' Binding the DefaultView makes each grid row's DataBoundItem a DataRowView, which the
        ' close handler depends on.
        DataGridView1.DataSource = DS.Tables("INCIDENCIAS").DefaultView
        cnn.Close()
        ' These names must exist in the loaded table, or the column lookup returns Nothing and the
        ' property access throws. Other handlers also address cells by position: 0 ID, 1 ESTADO, 2
        ' MOTIVO, 3 FECHAINICIO, 4 FECHACIERRE, 5 RADIO, 6 DESCRIPCION, 7 NINTERNO. The table's
        ' column order has to match.
        Me.DataGridView1.Columns("ID").ReadOnly = True
        Me.DataGridView1.Columns("ID").DefaultCellStyle.BackColor = Color.LightGray
        Me.DataGridView1.Columns("ESTADO").ReadOnly = True
        Me.DataGridView1.Columns("ESTADO").DefaultCellStyle.BackColor = Color.LightGray

        Me.DataGridView1.Columns("MOTIVO").ReadOnly = False
        Me.DataGridView1.Columns("MOTIVO").DefaultCellStyle.BackColor = Color.Empty
        Me.DataGridView1.Columns("RADIO").ReadOnly = False
        Me.DataGridView1.Columns("RADIO").DefaultCellStyle.BackColor = Color.Empty
        Me.DataGridView1.Columns("FECHAINICIO").ReadOnly = True
        Me.DataGridView1.Columns("FECHAINICIO").DefaultCellStyle.BackColor = Color.Empty
        Me.DataGridView1.Columns("FECHACIERRE").ReadOnly = True
        Me.DataGridView1.Columns("FECHACIERRE").DefaultCellStyle.BackColor = Color.Empty
        Me.DataGridView1.Columns("DESCRIPCION").ReadOnly = False
        Me.DataGridView1.Columns("DESCRIPCION").DefaultCellStyle.BackColor = Color.Empty
        Me.DataGridView1.Columns("NINTERNO").ReadOnly = True
        Me.DataGridView1.Columns("NINTERNO").DefaultCellStyle.BackColor = Color.Empty
        DataGridView1.Columns("NINTERNO").Visible = False


        cnn = Nothing
        ' Closing is allowed only while open incidents are shown. CargarCerradas turns it off.
        BtnCerrarInc.Enabled = True
    End Sub

    ''' <summary>
    ''' Same flow as CargarGrid, but it reads HISTORICO, filters on FECHACIERRE and makes every
    ''' column read-only and grey. It keeps its adapter in CargaCerradas, and no handler calls
    ''' Update on that adapter.
    ''' </summary>
    Private Sub CargarCerradas(ByVal todos As Boolean)
        Dim cnn As OleDbConnection
        cnn = New OleDbConnection("PROVIDER = MICROSOFT.ACE.OLEDB.12.0;" & "DATA SOURCE = C:\GestorDeIncidencias\BBDD\Incidencias.mdb")
        Dim objOleDBCommand As OleDbCommand
        objOleDBCommand = cnn.CreateCommand()

        If todos = True Then
            objOleDBCommand.CommandText = "SELECT * FROM HISTORICO"
            DTPickerFiltrar.ResetText()
        Else
            objOleDBCommand.CommandText = "SELECT * FROM HISTORICO WHERE FECHACIERRE >= ?"
            objOleDBCommand.Parameters.AddWithValue("@FECHACIERRE", DTPickerFiltrar.Value.Date.ToOADate())
        End If

        cnn.Open()
        CargaCerradas = New OleDbDataAdapter(objOleDBCommand)
        Dim CmdBCerradas As New OleDbCommandBuilder(carga)

        ' Replacing DS removes the INCIDENCIAS table, which is what keeps
        ' TextBoxMotivo_TextChanged from enabling the save button in this view.
        DS = New DataSet
        CargaCerradas.SelectCommand.Connection = cnn
        CargaCerradas.Fill(DS, "HISTORICO")

        DataGridView1.DataSource = DS.Tables("HISTORICO").DefaultView
        cnn.Close()
        Me.DataGridView1.Columns("ID").ReadOnly = True
        Me.DataGridView1.Columns("ID").DefaultCellStyle.BackColor = Color.LightGray
        Me.DataGridView1.Columns("ESTADO").ReadOnly = True
        Me.DataGridView1.Columns("ESTADO").DefaultCellStyle.BackColor = Color.LightGray

        Me.DataGridView1.Columns("MOTIVO").ReadOnly = True
        Me.DataGridView1.Columns("MOTIVO").DefaultCellStyle.BackColor = Color.LightGray
        Me.DataGridView1.Columns("RADIO").ReadOnly = True
        Me.DataGridView1.Columns("RADIO").DefaultCellStyle.BackColor = Color.LightGray
        Me.DataGridView1.Columns("FECHAINICIO").ReadOnly = True
        Me.DataGridView1.Columns("FECHAINICIO").DefaultCellStyle.BackColor = Color.LightGray
        Me.DataGridView1.Columns("FECHACIERRE").ReadOnly = True
        Me.DataGridView1.Columns("FECHACIERRE").DefaultCellStyle.BackColor = Color.LightGray
        Me.DataGridView1.Columns("DESCRIPCION").ReadOnly = True
        Me.DataGridView1.Columns("DESCRIPCION").DefaultCellStyle.BackColor = Color.LightGray
        Me.DataGridView1.Columns("NINTERNO").ReadOnly = True
        Me.DataGridView1.Columns("NINTERNO").DefaultCellStyle.BackColor = Color.LightGray
        cnn = Nothing
        BtnCerrarInc.Enabled = False
        ' Only INCIDENCIAS is saved, and it is not loaded here.
        BtnGuardarCambios.Enabled = False
    End Sub


    ''' <summary>
    ''' Opens the creation form modally. Whatever the dialog returns, the open view is reloaded
    ''' afterwards so a new incident shows up.
    ''' </summary>
    Sub BtnCrear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCrearInc.Click
        Dim CrearInc As New FormCrear
        CrearInc.ShowDialog()
        CargarGrid(True)

    End Sub

    Sub BtnCerrarInc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCerrarInc.Click
        ' Both cells are set before the copy so the HISTORICO row carries the closed state and the
        ' current time as FECHACIERRE. With an empty grid there is no current row to close.
        If DataGridView1.CurrentRow Is Nothing Then Exit Sub
        DataGridView1.CurrentRow.Cells(1).Value = "cerrada"
        DataGridView1.CurrentRow.Cells(4).Value = DateTime.Now
        ' HISTORICO is written through the GeoMedia document connection at index 2. The
        ' originating pipe exposes that table as a recordset that can take new rows.
        oConn = gobjGeoApp.Document.Connections(2)
        oConn.CreateOriginatingPipe(objOP)
        objOP.Table = "HISTORICO"
        objRS = objOP.OutputRecordset
        ' Once its output recordset is taken, the pipe is released and the recordset stays usable.
        objOP = Nothing
        If objRS.Updatable = True Then
            objRS.AddNew()
            ' Fields are copied by cell position, so this follows the column order listed in
            ' CargarGrid.
            objRS.GFields("ID").Value = DataGridView1.CurrentRow.Cells(0).Value
            objRS.GFields("ESTADO").Value = DataGridView1.CurrentRow.Cells(1).Value
            objRS.GFields("MOTIVO").Value = DataGridView1.CurrentRow.Cells(2).Value
            objRS.GFields("FECHAINICIO").Value = DataGridView1.CurrentRow.Cells(3).Value
            objRS.GFields("FECHACIERRE").Value = DataGridView1.CurrentRow.Cells(4).Value
            objRS.GFields("RADIO").Value = DataGridView1.CurrentRow.Cells(5).Value
            objRS.GFields("DESCRIPCION").Value = DataGridView1.CurrentRow.Cells(6).Value
            objRS.GFields("NINTERNO").Value = DataGridView1.CurrentRow.Cells(7).Value
        Else
            ' Without the HISTORICO copy the incident stays open, and the row gets its values back.
            MsgBox("Error actualizando datos")
            Me.BindingContext(DataGridView1.DataSource).CancelCurrentEdit()
            Exit Sub
        End If
        ' Commits the row added by AddNew. Only then does the grid row get deleted, so a failed
        ' insert throws before INCIDENCIAS is touched.
        objRS.Update()

        objRS = Nothing
        MsgBox("Incidencia cerrada")
        ' Deleting the bound row's DataRowView deletes its DataRow (Mono's Rows.Remove drops only the
        ' grid row), so carga.Update below sends a DELETE to INCIDENCIAS. The "cerrada" state and
        ' closing date written above reach only the HISTORICO copy.
        CType(DataGridView1.CurrentRow.DataBoundItem, DataRowView).Delete()
        carga.Update(DS.Tables("INCIDENCIAS"))
        ' Reloads so the deleted incident disappears and carga points at a fresh adapter.
        CargarGrid(True)
    End Sub

    Private Sub BtnSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSalir.Click
        ' Clearing the map selection means the next opening of the form finds nothing selected and
        ' starts with creation disabled.
        GMMapView1.MapViewSelectedObjects.Clear()
        Me.Hide()
        Me.Close()

    End Sub

    ''' <summary>
    ''' Sends the grid's pending edits on INCIDENCIAS through the command builder's UPDATE, then
    ''' reloads.
    ''' </summary>
    Public Sub BtnGuardarCambios_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGuardarCambios.Click
        ' Validate commits the cell being edited, and EndCurrentEdit ends the row's edit (Mono's
        ' Validate does neither); without them the last edit is not sent by Update. Only
        ' INCIDENCIAS is saved, so this needs the open view loaded.
        Me.Validate()
        Me.BindingContext(DataGridView1.DataSource).EndCurrentEdit()
        carga.Update(DS.Tables("INCIDENCIAS"))
        ' Marks every remaining row as unchanged, so a second Update would send nothing.
        DS.AcceptChanges()
        BtnGuardarCambios.Enabled = False
        MsgBox("incidencia guardada")
        ' The reload rebuilds DS, which drops the accepted state and rereads the stored values.
        CargarGrid(True)
    End Sub

    ''' <summary>
    ''' Copies the box's text straight into the current row's MOTIVO cell on every keystroke. The
    ''' value reaches the database only when the user saves. This also fires when CellDoubleClick
    ''' fills the box.
    ''' </summary>
    Private Sub TextBoxMotivo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxMotivo.TextChanged
        If DataGridView1.CurrentRow Is Nothing Then Exit Sub
        DataGridView1.CurrentRow.Cells(2).Value = TextBoxMotivo.Text
        ' Only INCIDENCIAS is saved, so saving is enabled only while it is loaded.
        If DS.Tables.Contains("INCIDENCIAS") Then
            BtnGuardarCambios.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Writes the box's text into DESCRIPCION. Example: ESTADO "abierta" enables saving, while
    ''' "cerrada" leaves the button as it was.
    ''' </summary>
    Private Sub TextBoxDesc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxDesc.TextChanged
        If DataGridView1.CurrentRow Is Nothing Then Exit Sub
        DataGridView1.CurrentRow.Cells(6).Value = TextBoxDesc.Text
        ' Only open incidents enable saving after a description edit; an empty ESTADO is not open.
        If DataGridView1.CurrentRow.Cells(1).Value & "" = "abierta" Then
            BtnGuardarCambios.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Copies the current row's ID, MOTIVO, FECHAINICIO and DESCRIPCION into the edit boxes.
    ''' </summary>
    Private Sub DataGridView1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick

        ' A double-click on a header of an empty grid leaves no current row. A field left empty
        ' (Null) shows as an empty box.
        If DataGridView1.CurrentRow Is Nothing Then Exit Sub
        TextBoxMotivo.Text = DataGridView1.CurrentRow.Cells(2).Value & ""
        TextBoxID.Text = DataGridView1.CurrentRow.Cells(0).Value
        TextBoxFecha.Text = DataGridView1.CurrentRow.Cells(3).Value & ""
        TextBoxDesc.Text = DataGridView1.CurrentRow.Cells(6).Value & ""
        ' Filling the boxes above fires their TextChanged handlers, which can enable saving.
        ' Turning it off here keeps saving disabled until the user actually types.
        BtnGuardarCambios.Enabled = False
    End Sub

    ''' <summary>
    ''' Any key press the form receives reloads every open incident. This rebuilds DS, so grid edits
    ''' not yet saved are lost.
    ''' </summary>
    Private Sub RecargarGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        CargarGrid(True)
    End Sub

    ''' <summary>
    ''' Runs only after a target file is chosen. It joins INCIDENCIAS to the CONST, EJE and ELEMPUN
    ''' feature tables on NINTERNO, shows each join in a map view's legend, and publishes that
    ''' legend to a KML file.
    ''' </summary>
    Private Sub BtnKML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnKML.Click
        Dim CONSTPipe As PDBPipe.EquijoinPipe = New PDBPipe.EquijoinPipeClass
        Dim EJEPipe As PDBPipe.EquijoinPipe = New PDBPipe.EquijoinPipeClass
        Dim ELEMPUNPipe As PDBPipe.EquijoinPipe = New PDBPipe.EquijoinPipeClass
        ' This local hides the form's GMMapView1 field, so the view picked below is used only
        ' inside this method.
        Dim GMMapView1 As MapviewLib.GMMapView = New MapviewLib.GMMapView
        Dim Leg1, Leg2, Leg3 As PView.LegendEntry
        Dim oConnInc As PClient.Connection = New PClient.Connection
        Dim oconnEje As PClient.Connection = New PClient.Connection
        Dim InputIncidencias, InputConst, InputEje, InputElemPunt As PPipe.OriginatingPipe
        Dim InputIncidenciasRs, InputConstRs, InputEjeRs, InputElemPuntRs As GDO.GRecordset
        Dim InputJoinEjeRs, InputJoinConstRs, InputJoinElemPuntRs As GDO.GRecordset
        Dim joinFields(1, 0) As String
        Dim objCS As PCSS.CoordSystem

        If SaveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' Feature tables are read from the connection at index 1 and incidents from the one at
            ' index 2. The geometry field names differ in case between the two.
            oconnEje = gobjGeoApp.Document.Connections(1)
            oConnInc = gobjGeoApp.Document.Connections(2)

            'DEFINE ENTRADAS DE DATOS DE INCIDENCIAS Y GEOMETRIA EJE Y CONSTRUCCIONES
            With oConnInc
                .CreateOriginatingPipe(InputIncidencias)
                InputIncidencias.Table = "INCIDENCIAS"
                InputIncidencias.GeometryFieldName = "geometry"
                InputIncidenciasRs = InputIncidencias.OutputRecordset
                InputIncidencias = Nothing
            End With

            With oconnEje
                .CreateOriginatingPipe(InputConst)
                InputConst.Table = "CONST"
                InputConst.GeometryFieldName = "Geometry"
                InputConstRs = InputConst.OutputRecordset
                InputConst = Nothing
            End With

            With oconnEje
                .CreateOriginatingPipe(InputEje)
                InputEje.Table = "EJE"
                InputEje.GeometryFieldName = "Geometry"
                InputEjeRs = InputEje.OutputRecordset
                InputEje = Nothing
            End With
            With oconnEje
                .CreateOriginatingPipe(InputElemPunt)
                InputElemPunt.Table = "ELEMPUN"
                InputElemPunt.GeometryFieldName = "Geometry"
                InputElemPuntRs = InputElemPunt.OutputRecordset
                InputElemPunt = Nothing
            End With

            'DEFINE RELACIONES EQUIJOIN DE INCIDENCIAS Y GEOMETRIA EJE Y CONSTRUCCIONES

            CONSTPipe = CreateObject("GeoMedia.Equijoinpipe")
            EJEPipe = CreateObject("GeoMedia.Equijoinpipe")
            ELEMPUNPipe = CreateObject("GeoMedia.Equijoinpipe")

            ' The first index chooses the left (0) or right (1) field name and the second index
            ' the pair. There is one pair, matching NINTERNO on both sides.
            joinFields(0, 0) = "NINTERNO" : joinFields(1, 0) = "NINTERNO"

            With CONSTPipe
                .JoinFieldNames = joinFields
                ' The same incidents recordset is the left input of all three joins. An incident
                ' therefore appears in every output whose feature table holds a matching NINTERNO.
                .LeftRecordset = InputIncidenciasRs
                .RightRecordset = InputConstRs
            End With
            InputJoinConstRs = CONSTPipe.OutputRecordset
            CONSTPipe = Nothing

            With EJEPipe
                .JoinFieldNames = joinFields
                .LeftRecordset = InputIncidenciasRs
                .RightRecordset = InputEjeRs
            End With
            InputJoinEjeRs = EJEPipe.OutputRecordset
            EJEPipe = Nothing

            With ELEMPUNPipe
                .JoinFieldNames = joinFields
                .LeftRecordset = InputIncidenciasRs
                .RightRecordset = InputElemPuntRs
            End With
            InputJoinElemPuntRs = ELEMPUNPipe.OutputRecordset
            ELEMPUNPipe = Nothing

            'CREACION Y VINCULACION DE ESTILOS A CAPAS DE LEYENDA

            '** Get styles for area, line and point features. **
            Dim AreaStyle As PView.StyleDefinition = Nothing
            Dim oStlSvcArea As New PView.StyleService
            ' GetStyle returns the named style through its second argument.
            oStlSvcArea.GetStyle("Area Style", AreaStyle)

            Dim LineStyle As PView.StyleDefinition = Nothing
            Dim oStlSvcLine As New PView.StyleService
            oStlSvcLine.GetStyle("Simple Line Style", LineStyle)

            Dim PointStyle As PView.StyleDefinition = Nothing
            Dim oStlSvcPoint As New PView.StyleService
            oStlSvcPoint.GetStyle("Symbol Style", PointStyle)

            '** Create legend entries for area, line and point data **

            Leg1 = CreateObject("Geomedia.LegendEntry")
            With Leg1
                .InputRecordset = InputJoinConstRs
                .Title = "Incidencias en Areas"
                .Style = AreaStyle
                .GeometryFieldName = "Geometry"
            End With

            Leg2 = CreateObject("Geomedia.LegendEntry")
            With Leg2
                .InputRecordset = InputJoinEjeRs
                .Title = "Incidencias en lineas"
                .Style = LineStyle
                .GeometryFieldName = "Geometry"
            End With

            Leg3 = CreateObject("Geomedia.LegendEntry")
            With Leg3
                .InputRecordset = InputJoinElemPuntRs
                .Title = "Incidencias en puntos"
                .Style = PointStyle
                .GeometryFieldName = "Geometry"
            End With

            '******************** KML *****************
            '******************************************

            '//** create a new mapwindow  **
            mapWind = gobjGeoApp.Document.NewMapWindow()
            ' Keeps the view of the last MapWindow at index 2 or above in the collection read in
            ' Load.
            For i = 2 To objwnds.Count
                If objwnds.Item(i).Type = "MapWindow" Then
                    GMMapView1 = objwnds.Item(i).MapView
                End If
            Next i

            '//** Get the legend object of the map view. **
            Dim mapDocLeg As Object = New PView.Legend
            ' The Legend created above is replaced by the chosen view's own legend, and that
            ' legend is what gets exported.
            mapDocLeg = GMMapView1.Legend

            '//** Add the attribute on each layer **
            Dim publishKMLProperty As PDBPipe.GMProperty = CreateObject("GeoMedia.GMProperty")
            publishKMLProperty.Name = "KMLPublishAttributes"
            publishKMLProperty.Value = True
            Leg1.PropertySet.Append(publishKMLProperty)
            Leg2.PropertySet.Append(publishKMLProperty)
            Leg3.PropertySet.Append(publishKMLProperty)

            '**Extract the incidencia from the feature data and set it as the KML feature name
            Dim KmlFeatureProperty As PDBPipe.GMProperty = CreateObject("GeoMedia.GMProperty")

            ' The functional attribute evaluates MOTIVO for each feature, so every KML placemark
            ' is named after its incident's reason.
            Dim attnamedMotivo As PDBPipe.FunctionalAttribute = CreateObject("GeoMedia.FunctionalAttribute")
            attnamedMotivo.Expression = "MOTIVO"
            KmlFeatureProperty.Name = "KMLFeatureName"
            KmlFeatureProperty.Value = attnamedMotivo
            Leg1.PropertySet.Append(KmlFeatureProperty)
            Leg2.PropertySet.Append(KmlFeatureProperty)
            Leg3.PropertySet.Append(KmlFeatureProperty)

            '//** Append the legend entry to the map window legend. 
            mapDocLeg.LegendEntries.Append(Leg1)
            mapDocLeg.LegendEntries.Append(Leg2)
            mapDocLeg.LegendEntries.Append(Leg3)


            ' Loading the entries draws them in the view, and Fit zooms the view to all of them.
            Leg1.LoadData()
            Leg2.LoadData()
            Leg3.LoadData()
            GMMapView1.Fit()

            'SE EXPORTA EL KML - version script----------------------------------------------------

            Dim extensionKml As String = ".kml"

            ' Query the active document's CoordSystemMgr for a coordinate system to define the KML result file
            objCS = gobjGeoApp.Document.CoordSystemsMgr.CoordSystem

            ' The export uses the document's coordinate system and the legend filled above.
            With sKML
                .CanvasType = "kml"
                .InputCoordSystem = objCS
                .InputLegend = mapDocLeg

                ' The extension is added only where the user did not type it: "zona" and
                ' "zona.kml" are both written as "zona.kml".
                .OutputDataTarget = If(SaveFileDialog1.FileName.EndsWith(extensionKml, StringComparison.OrdinalIgnoreCase), SaveFileDialog1.FileName, SaveFileDialog1.FileName + extensionKml)
            End With

            Try
                ' Any exception from the export is caught and its message is shown after the error
                ' text.
                sKML.Execute()
                MsgBox("KML exportado correctamente")
            Catch ex As Exception
                MsgBox("Error, KML no exportado" & ex.Message)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Appends every row of the workbook's Hoja1 sheet to INCIDENCIAS in the Access file. The query
    ''' runs on the Excel connection, and the IN clause names the target database.
    ''' </summary>
    Private Sub BtnXLS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnXLS.Click
        If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            Dim strNombreExcel As String = OpenFileDialog1.FileName

            ' HDR=Yes makes the sheet's first row the column names instead of data.
            Dim strCadenaConexion As String = "Provider=Microsoft.ACE.OLEDB.12.0;Extended Properties='Excel 12.0 Xml;HDR=Yes';" & "Data Source=" & strNombreExcel
            Dim strHojaExcel = "[Hoja1$]"
            Dim strRutaAccess As String = "C:\GestorDeIncidencias\BBDD\Incidencias.mdb"
            Dim strTabla As String = "INCIDENCIAS"

            Dim strConsulta As String = String.Format("INSERT INTO {0} IN '{1}' SELECT * FROM {2}", strTabla, strRutaAccess, strHojaExcel)

            Try
                Using objConexionExcel As OleDbConnection = New OleDbConnection(strCadenaConexion)
                    Dim objComandoIncidencias As OleDbCommand = objConexionExcel.CreateCommand()
                    objComandoIncidencias.CommandText = strConsulta
                    objConexionExcel.Open()
                    ' ExecuteNonQuery returns the number of rows inserted. The grid isn't reloaded
                    ' here, so imported rows appear after the next load.
                    Dim numIncidencias As Integer = objComandoIncidencias.ExecuteNonQuery()
                    MsgBox("Número de incidencias añadidas: " & numIncidencias)
                    objConexionExcel.Close()
                End Using

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        End If
    End Sub
    ''' <summary>
    ''' When the date dropdown closes, reloads whichever view the radio buttons select, filtered
    ''' from the chosen day on.
    ''' </summary>
    Private Sub DTPickerFiltrar_closeup(ByVal sender As Object, ByVal e As System.EventArgs) Handles DTPickerFiltrar.CloseUp
        If (RadioBtnCerradas.Checked) Then
            CargarCerradas(False)
        Else : CargarGrid(False)
        End If

    End Sub

    ''' <summary>
    ''' CheckedChanged fires both for the button turned on and for the one turned off, and neither
    ''' handler reads Checked. Each switch therefore runs both loads, and the handler raised last
    ''' decides which view is shown.
    ''' </summary>
    Private Sub RadioBtnAbiertas_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnAbiertas.CheckedChanged

        CargarGrid(True)
    End Sub

    Private Sub RadioBtnCerradas_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBtnCerradas.CheckedChanged
        CargarCerradas(True)
    End Sub
End Class

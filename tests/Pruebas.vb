Imports GeoMediaCommand
Imports Intergraph.GeoMedia

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Each test drives the add-in as the host example joins it, on its own copy of the stand-ins' drive C:.
Public Class Pruebas
    Implements IDisposable

    ''' <summary>
    ''' Directory of the test assembly, which holds the C folder the build copies, the data
    ''' workbooks and, since the file dialogs open where they were last, the KML output.
    ''' </summary>
    Private Shared ReadOnly Aqui As String = Path.GetDirectoryName(GetType(Pruebas).Assembly.Location)
    Private Const Privado = BindingFlags.NonPublic Or BindingFlags.Instance
    ''' <summary>
    ''' A new random folder under the temp path for each test instance, so each test works on its
    ''' own drive C: and nothing one test writes is seen by another.
    ''' </summary>
    Private ReadOnly Unidad As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' Where Almacen.Ruta puts C:\GestorDeIncidencias\BBDD\Incidencias.mdb once UNIDAD_C names
    ''' Unidad: the file behind the host's connection 2, so Sembrar and Leer see what the add-in
    ''' writes.
    ''' </summary>
    Private ReadOnly Base As String = Path.Combine(Unidad, "GestorDeIncidencias", "BBDD", "Incidencias.mdb")
    ''' <summary>
    ''' The form opened by Abrir; Dialogos looks up its file dialogs and Dispose disposes it.
    ''' </summary>
    Private frm As frmIncidencias

    Public Sub New()
        Directory.CreateDirectory(Path.GetDirectoryName(Base))
        ' Copies every seed file from the build's C folder, so the tests change copies and the
        ' seed files stay as built.
        For Each archivo In Directory.GetFiles(Path.Combine(Aqui, "C", "GestorDeIncidencias", "BBDD"))
            File.Copy(archivo, Path.Combine(Path.GetDirectoryName(Base), Path.GetFileName(archivo)))
        Next
        ' The variable is process-wide, which is why the assembly turns off test parallelization;
        ' it is set before any C:\ path is resolved.
        Environment.SetEnvironmentVariable("UNIDAD_C", Unidad)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Tests that never call Abrir leave frm as Nothing.
        frm?.Dispose()
        ' Removes the copied databases; the KML files written beside the assembly are outside
        ' Unidad and stay.
        Directory.Delete(Unidad, True)
    End Sub

    ' Adds rows (ID, ESTADO, MOTIVO, FECHAINICIO, FECHACIERRE, RADIO, DESCRIPCION, NINTERNO) to a table.
    Private Sub Sembrar(tabla As String, ParamArray filas As Object()())
        ' The whole DataSet is read and saved again, so the tables that are not seeded keep their
        ' rows.
        Dim destino = Leer(tabla)
        For Each fila In filas
            ' The values go in by column position; Nothing in an AutoIncrement ID takes the next
            ' number, so the first seeded row of INCIDENCIAS gets ID 1, as the edit and close
            ' tests expect.
            destino.Rows.Add(fila)
        Next
        Almacen.Guardar(destino.DataSet, Base)
    End Sub

    Private Function Leer(tabla As String) As DataTable
        ' Each call reads the file again, so assertions see what was saved, not a copy held in
        ' memory.
        Return Almacen.Leer(Base).Tables(tabla)
    End Function

    ' The add-in initialized by the host with these features selected, and its form shown.
    Private Function Abrir(ParamArray ninternos As String()) As frmIncidencias
        ' Only Initialize is called; the form is then shown modelessly, so Show returns and the
        ' test can drive it, unlike Host.Main, where Activate opens it modally.
        Call New Incidencias().Initialize(Host.Abrir(ninternos), New PCmdMgr.GMViewListeners)
        frm = New frmIncidencias
        ' Showing the form runs its Load, which reads the map selection; the Carga test checks
        ' this by the enabled Crear button and NInternoSeleccionado.
        frm.Show()
        Return frm
    End Function

    ' Runs accion while a timer answers the modal dialogs that it opens: a message box is read and
    ' closed, a file dialog of the form takes archivo, any other modal form goes to otro.
    Private Function Dialogos(accion As Action, Optional archivo As String = Nothing, Optional otro As Action(Of Form) = Nothing) As List(Of String)
        Dim mensajes As New List(Of String)
        ' A WinForms timer ticks through the message loop, which a modal dialog keeps pumping
        ' while accion waits, so the handler runs while each dialog is open; it checks every 50
        ' ms.
        Using reloj As New Timer With {.Interval = 50}
            AddHandler reloj.Tick,
                Sub()
                    ' The modal forms are copied into an array first, because closing one changes
                    ' Application.OpenForms during the loop.
                    For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToArray()
                        ' The message box form is matched by type name and read through its
                        ' private msgbox_text field, because the type is not public.
                        If f.GetType().Name = "MessageBoxForm" Then
                            mensajes.Add(CStr(f.GetType().GetField("msgbox_text", Privado).GetValue(f)))
                            f.Close()
                            Continue For
                        End If
                        ' Each FileDialog keeps its window in the private field form, which tells
                        ' which of the form's two dialogs f belongs to; when frm is Nothing, as
                        ' under Host.Main, neither matches.
                        Dim dialogo = {CType(frm?.OpenFileDialog1, FileDialog), frm?.SaveFileDialog1}.FirstOrDefault(Function(d) d IsNot Nothing AndAlso GetType(FileDialog).GetField("form", Privado).GetValue(d) Is f)
                        If dialogo Is Nothing Then
                            ' otro must be given whenever accion can open a modal form other than
                            ' a message box or one of the form's file dialogs.
                            otro(f)
                        Else
                            ' Types the name into the dialog and presses its Open or Save button,
                            ' as a user would.
                            CType(GetType(FileDialog).GetField("fileNameComboBox", Privado).GetValue(dialogo), ComboBox).Text = archivo
                            CType(GetType(FileDialog).GetField("openSaveButton", Privado).GetValue(dialogo), Button).PerformClick()
                        End If
                    Next
                End Sub
            ' Started before accion, because accion does not return until the dialogs it opens are
            ' closed.
            reloj.Start()
            accion()
        End Using
        Return mensajes
    End Function

    ' Raises a protected On... event method of a control, as a user's action would.
    Private Shared Sub Lanzar(control As Control, metodo As String, e As EventArgs)
        ' GetMethod with these flags also finds protected On... methods inherited from base
        ' classes; invoking one runs the event's handlers.
        control.GetType().GetMethod(metodo, Privado).Invoke(control, {e})
    End Sub

    <Fact>
    Public Sub Arranque_ComoElHost_AbreElGestorModalCentradoConLasAbiertas()
        Sembrar("INCIDENCIAS", {Nothing, "abierta", "Farola rota", Date.Now, DBNull.Value, 5.0, "Sin luz", 21.0})
        Dim modal = False, centrado = False, filas = -1
        ' Main activates the add-in, which opens the manager modally; otro checks it, then closes
        ' it, which lets Activate and Main return.
        Dialogos(Sub() Host.Main({"21"}), otro:=
            Sub(f)
                modal = f.Modal : centrado = f.StartPosition = FormStartPosition.CenterScreen
                filas = CType(f, frmIncidencias).DataGridView1.Rows.Count
                f.Close()
            End Sub)
        Assert.True(modal)
        Assert.True(centrado)
        Assert.Equal(1, filas)
    End Sub

    <Fact>
    Public Sub Carga_ConUnaEntidadSeleccionadaHabilitaCrearYLeeSuNinterno_SinNingunaNo()
        ' Selecting "22" finds the features with NINTERNO 22 in the cartography warehouse; the
        ' Load then enables Crear and keeps 22.
        Assert.True(Abrir("22").BtnCrearInc.Enabled)
        Assert.Equal(22.0, compartir.NInternoSeleccionado)
        frm.Dispose()
        Assert.False(Abrir().BtnCrearInc.Enabled)
    End Sub

    <Fact>
    Public Sub Abiertas_ListaINCIDENCIASConNinternoOcultoYPermiteCerrar()
        Sembrar("INCIDENCIAS", {Nothing, "abierta", "Farola rota", Date.Now, DBNull.Value, 5.0, "Sin luz", 21.0})
        Dim rejilla = Abrir().DataGridView1
        Assert.Equal(1, rejilla.Rows.Count)
        Assert.False(rejilla.Columns("NINTERNO").Visible)
        Assert.True(rejilla.Columns("ID").ReadOnly)
        Assert.False(rejilla.Columns("MOTIVO").ReadOnly)
        Assert.True(frm.BtnCerrarInc.Enabled)
    End Sub

    <Fact>
    Public Sub Cerradas_ListaHISTORICOSoloLecturaYNoPermiteCerrarNiGuardar()
        Sembrar("INCIDENCIAS", {Nothing, "abierta", "Farola rota", Date.Now, DBNull.Value, 5.0, "Sin luz", 21.0})
        Sembrar("HISTORICO", {7, "cerrada", "Bache", Date.Now.AddDays(-3), Date.Now, 10.0, "Tapado", 11.0})
        ' The motivo is edited before switching to closed incidents, and again afterwards, and
        ' Guardar must stay disabled both times.
        Abrir().TextBoxMotivo.Text = "Farola fundida"
        frm.RadioBtnCerradas.Checked = True
        Assert.Equal("Bache", frm.DataGridView1.Rows.Cast(Of DataGridViewRow).Single().Cells("MOTIVO").Value)
        Assert.True(frm.DataGridView1.Columns.Cast(Of DataGridViewColumn).All(Function(c) c.ReadOnly))
        Assert.False(frm.BtnCerrarInc.Enabled)
        Assert.False(frm.BtnGuardarCambios.Enabled)
        frm.TextBoxMotivo.Text = "Bache tapado"
        Assert.False(frm.BtnGuardarCambios.Enabled)
    End Sub

    <Fact>
    Public Sub Filtro_GuardaLasDelMediodiaDelDiaElegidoYQuitaLasDelDiaAnterior()
        ' A fixed day: one row at noon that day, another at noon the day before.
        Dim dia = #3/10/2026#
        Sembrar("INCIDENCIAS", {Nothing, "abierta", "hoy", dia.AddHours(12), DBNull.Value, 1.0, "", 21.0},
                               {Nothing, "abierta", "ayer", dia.AddHours(-12), DBNull.Value, 1.0, "", 22.0})
        ' Both HISTORICO rows start five days earlier and differ only in FECHACIERRE, so keeping
        ' just "hoy" among closed incidents means their filter compares the closing date.
        Sembrar("HISTORICO", {1, "cerrada", "hoy", dia.AddDays(-5), dia.AddHours(12), 1.0, "", 21.0},
                             {2, "cerrada", "ayer", dia.AddDays(-5), dia.AddHours(-12), 1.0, "", 22.0})
        For Each cerradas In {False, True}
            Abrir().RadioBtnCerradas.Checked = cerradas
            ' 09:00 of the chosen day: "hoy" is three hours later and "ayer" twenty-one hours
            ' earlier.
            frm.DTPickerFiltrar.Value = dia.AddHours(9)
            ' Setting Value alone does not filter; CloseUp is raised as if the calendar drop-down
            ' had closed.
            Lanzar(frm.DTPickerFiltrar, "OnCloseUp", EventArgs.Empty)
            Assert.Equal({"hoy"}, frm.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("MOTIVO").Value)))
            frm.Dispose()
        Next
    End Sub

    <Fact>
    Public Sub Crear_AñadeUnaAbiertaParaLaEntidadSeleccionada_CerrarElFormularioNoAñadeNada()
        Abrir("21")
        ' Closing FormCrear without pressing Crear must leave INCIDENCIAS empty.
        Dialogos(Sub() frm.BtnCrearInc.PerformClick(), otro:=Sub(f) f.Close())
        Assert.Equal(0, Leer("INCIDENCIAS").Rows.Count)
        Dialogos(Sub() frm.BtnCrearInc.PerformClick(), otro:=
            Sub(f)
                Dim crear = CType(f, FormCrear)
                crear.TextBoxMotivo.Text = "Farola rota"
                crear.NumericUpDownRadio.Value = 15
                crear.BtnCrear.PerformClick()
            End Sub)
        Dim fila = Leer("INCIDENCIAS").Rows.Cast(Of DataRow).Single()
        ' Compared as strings: NINTERNO 21 from the selection, RADIO 15 from the spin box, and
        ' only the date part of FECHAINICIO.
        Assert.Equal({"abierta", "Farola rota", "21", "15", Date.Today.ToString()}, {fila("ESTADO"), fila("MOTIVO"), fila("NINTERNO"), fila("RADIO"), CDate(fila("FECHAINICIO")).Date}.Select(Function(v) v.ToString()))
        Assert.Equal(1, frm.DataGridView1.Rows.Count)
    End Sub

    <Fact>
    Public Sub Editar_DobleClicRellenaTambienConCamposVaciosYGuardarEscribeINCIDENCIAS()
        Sembrar("INCIDENCIAS", {Nothing, "abierta", "Farola rota", Date.Now, DBNull.Value, 5.0, "Sin luz", 21.0},
                               {Nothing, "abierta", DBNull.Value, Date.Now, DBNull.Value, 5.0, DBNull.Value, 22.0})
        ' Column 2 is MOTIVO; the double-click copies the row into the text boxes.
        Lanzar(Abrir().DataGridView1, "OnCellDoubleClick", New DataGridViewCellEventArgs(2, 0))
        Assert.Equal({"1", "Farola rota", "Sin luz"}, {frm.TextBoxID.Text, frm.TextBoxMotivo.Text, frm.TextBoxDesc.Text})
        Assert.False(frm.BtnGuardarCambios.Enabled)
        frm.TextBoxMotivo.Text = "Farola fundida"
        Assert.True(frm.BtnGuardarCambios.Enabled)
        Assert.Equal({"incidencia guardada"}, Dialogos(Sub() frm.BtnGuardarCambios.PerformClick()))
        Assert.Equal("Farola fundida", Leer("INCIDENCIAS").Rows(0)("MOTIVO"))
        ' Row 1 is made current first, as a user's click would, before its double-click; its
        ' DBNull MOTIVO and DESCRIPCION must come out as empty text.
        frm.DataGridView1.CurrentCell = frm.DataGridView1.Rows(1).Cells(2)
        Lanzar(frm.DataGridView1, "OnCellDoubleClick", New DataGridViewCellEventArgs(2, 1))
        Assert.Equal({"2", "", ""}, {frm.TextBoxID.Text, frm.TextBoxMotivo.Text, frm.TextBoxDesc.Text})
    End Sub

    <Fact>
    Public Sub Cerrar_PasaLaFilaAHISTORICOCerradaYLaQuitaDeINCIDENCIAS_SinCopiaLaDejaAbierta()
        Sembrar("INCIDENCIAS", {Nothing, "abierta", "Farola rota", Date.Now.AddDays(-1), DBNull.Value, 5.0, "Sin luz", 21.0})
        Abrir()
        Dim historico = CType(gobjGeoApp, GeoMedia.Application).Document.Connections(2)
        ' Connection 2 gives read-only recordsets, which have no file to save to, so writing
        ' HISTORICO throws and the add-in must keep the row open.
        historico.SoloLectura = True
        Assert.Equal({"Error actualizando datos"}, Dialogos(Sub() frm.BtnCerrarInc.PerformClick()))
        Assert.Equal(1, Leer("INCIDENCIAS").Rows.Count)
        Assert.Equal("abierta", frm.DataGridView1.Rows(0).Cells("ESTADO").Value)
        historico.SoloLectura = False
        Assert.Equal({"Incidencia cerrada"}, Dialogos(Sub() frm.BtnCerrarInc.PerformClick()))
        Assert.Equal(0, Leer("INCIDENCIAS").Rows.Count)
        Dim fila = Leer("HISTORICO").Rows.Cast(Of DataRow).Single()
        ' The ID 1 that the AutoNumber gave in INCIDENCIAS is carried over to HISTORICO.
        Assert.Equal({"1", "cerrada", "Farola rota", "21"}, {fila("ID"), fila("ESTADO"), fila("MOTIVO"), fila("NINTERNO")}.Select(Function(v) v.ToString()))
        Assert.Equal(Date.Today, CDate(fila("FECHACIERRE")).Date)
        Assert.Equal(0, frm.DataGridView1.Rows.Count)
    End Sub

    <Fact>
    Public Sub Importar_UnLibroSinHoja1DaElErrorYUnoDeDosFilasLasAñade()
        Abrir()
        ' The error must name the sheet Hoja1 that this workbook lacks, and nothing may be added.
        Dim errores = Dialogos(Sub() frm.BtnXLS.PerformClick(), Path.Combine(Aqui, "data", "sinhoja.xlsx"))
        Assert.Contains("Hoja1", errores.Single())
        Assert.Equal(0, Leer("INCIDENCIAS").Rows.Count)
        Assert.Equal({"Número de incidencias añadidas: 2"}, Dialogos(Sub() frm.BtnXLS.PerformClick(), Path.Combine(Aqui, "data", "dos.xlsx")))
        ' The list is reloaded explicitly, because the import does not refresh it.
        frm.CargarGrid(True)
        Assert.Equal({"Farola rota", "Bache"}, frm.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("MOTIVO").Value)))
    End Sub

    <Fact>
    Public Sub ExportarKML_UnaCarpetaPorCapaYUnaMarcaPorIncidenciaUnida()
        ' NINTERNO 1 matches a feature of the area layer, 21 one of the point layer, and 99 none,
        ' so the inner join gives "En nada" no placemark.
        Sembrar("INCIDENCIAS", {Nothing, "abierta", "En area", Date.Now, DBNull.Value, 5.0, "", 1.0},
                               {Nothing, "abierta", "En punto", Date.Now, DBNull.Value, 5.0, "", 21.0},
                               {Nothing, "abierta", "En nada", Date.Now, DBNull.Value, 5.0, "", 99.0})
        Abrir()
        ' In the test's folder, which outlives the test: the file dialogs open where they were last.
        Dim salida = Path.Combine(Aqui, Path.GetFileName(Unidad)), carpeta = salida & "zona"
        ' A name without an extension is saved as zona.kml.
        Assert.Equal({"KML exportado correctamente"}, Dialogos(Sub() frm.BtnKML.PerformClick(), carpeta))
        Dim k As XNamespace = "http://www.opengis.net/kml/2.2"
        Dim capas = XDocument.Load(carpeta & ".kml").Descendants(k + "Folder").ToDictionary(Function(c) c.Element(k + "name").Value, Function(c) c.Elements(k + "Placemark").ToArray())
        Assert.Equal({"Incidencias en Areas", "Incidencias en lineas", "Incidencias en puntos"}, capas.Keys)
        Assert.Equal("En area", capas("Incidencias en Areas").Single().Element(k + "name").Value)
        Assert.Empty(capas("Incidencias en lineas"))
        Dim punto = capas("Incidencias en puntos").Single()
        Assert.Equal("En punto", punto.Element(k + "name").Value)
        Assert.Equal("21", punto.Descendants(k + "Data").Single(Function(d) d.Attribute("name").Value = "NINTERNO").Value)
        ' The stored WKT pair, separated by a space, comes out as longitude,latitude with a comma.
        Assert.Equal("-3.7035,40.4165", punto.Element(k + "Point").Value)

        Dialogos(Sub() frm.BtnKML.PerformClick(), salida & "otra.kml")
        Assert.True(File.Exists(salida & "otra.kml"))
        ' A name that already ends in .kml is not given the extension twice.
        Assert.False(File.Exists(salida & "otra.kml.kml"))
        ' A folder with the file's name makes the save fail, which must end in the error message.
        Directory.CreateDirectory(salida & "ocupada.kml")
        Assert.StartsWith("Error, KML no exportado", Dialogos(Sub() frm.BtnKML.PerformClick(), salida & "ocupada").Single())
    End Sub

    <Fact>
    Public Sub Salir_QuitaLaSeleccionDelMapaYCierraElFormulario()
        Abrir("21")
        ' Taken before Salir, which disposes the form.
        Dim vista = CType(gobjGeoApp, GeoMedia.Application).Windows.Item(1).MapView
        frm.BtnSalir.PerformClick()
        Assert.Equal(0, vista.MapViewSelectedObjects.Count)
        Assert.True(frm.IsDisposed)
    End Sub

    <Fact>
    Public Sub TeclaEnElFormulario_RecargaLaLista()
        Abrir()
        Sembrar("INCIDENCIAS", {Nothing, "abierta", "Farola rota", Date.Now, DBNull.Value, 5.0, "Sin luz", 21.0})
        ' The row was seeded after the form opened, so it only appears if the key press reloads
        ' the list.
        Lanzar(frm, "OnKeyPress", New KeyPressEventArgs("a"c))
        Assert.Equal(1, frm.DataGridView1.Rows.Count)
    End Sub
End Class

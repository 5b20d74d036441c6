Imports Intergraph.GeoMedia



''' <summary>
''' Creates an open incident for the feature selected on the map, whose NINTERNO Load left in
''' NInternoSeleccionado.
''' </summary>
Public Class FormCrear

    Dim oConn As PClient.Connection
    Dim objOP As PClient.OriginatingPipe

    Sub BtnCrear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCrear.Click
        ' The row goes to INCIDENCIAS through the host's connection 2, as closing writes HISTORICO;
        ' ID is left to the AutoNumber.
        oConn = gobjGeoApp.Document.Connections(2)
        oConn.CreateOriginatingPipe(objOP)
        objOP.Table = "INCIDENCIAS"
        objRS = objOP.OutputRecordset
        objOP = Nothing
        objRS.AddNew()
        objRS.GFields("ESTADO").Value = "abierta"
        objRS.GFields("MOTIVO").Value = TextBoxMotivo.Text
        objRS.GFields("FECHAINICIO").Value = DateTime.Now
        objRS.GFields("RADIO").Value = NumericUpDownRadio.Value
        objRS.GFields("DESCRIPCION").Value = TextBoxDesc.Text
        objRS.GFields("NINTERNO").Value = NInternoSeleccionado
        objRS.Update()
        objRS = Nothing
        Me.Close()
    End Sub
End Class

' The host's part, as GeoMedia plays it for the add-in, and no more: a document whose Connections(1)
' is the cartography warehouse and Connections(2) the incidents database, and one map window whose
' view has selected the features whose NINTERNO values are given on the command line; then the
' add-in, created by its ProgId, is initialized and activated.
Imports Intergraph.GeoMedia

Public Module Host

    Public Function Abrir(ParamArray ninternos As String()) As GeoMedia.Application
        Dim aplicacion As New GeoMedia.Application(New PClient.Connection With {.Location = "C:\GestorDeIncidencias\BBDD\Cartografia.mdb"},
                                                   New PClient.Connection With {.Location = "C:\GestorDeIncidencias\BBDD\Incidencias.mdb"})
        For Each ninterno In ninternos
            aplicacion.Windows.Item(1).MapView.MapViewSelectedObjects.Add(aplicacion.Document.Connections(1), CDbl(ninterno))
        Next
        Return aplicacion
    End Function

    Sub Main(ByVal args As String())
        Dim comando As Object = CreateObject("GeoMediaCommand.Incidencias")
        comando.Initialize(Abrir(args), New PCmdMgr.GMViewListeners)
        comando.Activate()
        ' Terminate is not called: Marshal.ReleaseComObject refuses any object that is not a real COM
        ' object, and no stand-in under Mono is one.
    End Sub
End Module

' Stand-in for the GeoMedia host and its interop assemblies, with only what src/ and the host example
' call: the application with its live Windows collection, map windows and views with a selection, the
' document's connections, and originating pipes and recordsets that read and write the warehouses
' (files, see Almacen.vb). Nothing is rendered.

Namespace Intergraph.GeoMedia.GeoMedia
    Public Class Application
        Public ReadOnly Property Windows As New Windows
        Public ReadOnly Property Document As Document

        ' The host opens its document on these connections, with one map window.
        Public Sub New(ParamArray conexiones As PClient.Connection())
            Document = New Document With {.Ventanas = Windows, .Conexiones = conexiones}
            Document.NewMapWindow()
        End Sub
    End Class

    Public Class Document
        Friend Ventanas As Windows, Conexiones As PClient.Connection()
        Public ReadOnly Property CoordSystemsMgr As New PCSS.CoordSystemsMgr

        Public ReadOnly Property Connections(indice As Integer) As PClient.Connection
            Get
                Return Conexiones(indice - 1)
            End Get
        End Property

        Public Function NewMapWindow() As MapWindow
            Dim ventana As New MapWindow
            Ventanas.Lista.Add(ventana)
            Return ventana
        End Function
    End Class

    ' The host's collections count their items from 1.
    Public Class Coleccion(Of T)
        Friend ReadOnly Lista As New List(Of T)

        Public ReadOnly Property Count As Integer
            Get
                Return Lista.Count
            End Get
        End Property

        Public Function Item(indice As Integer) As T
            Return Lista(indice - 1)
        End Function
    End Class

    Public Class Windows
        Inherits Coleccion(Of MapWindow)
    End Class

    Public Class MapWindow
        Public ReadOnly Property Type As String = "MapWindow"
        Public ReadOnly Property MapView As New MapviewLib.GMMapView
    End Class
End Namespace

Namespace Intergraph.GeoMedia.MapviewLib
    Public Class GMMapView
        Public ReadOnly Property MapViewSelectedObjects As New SelectedObjects
        Public ReadOnly Property Legend As New PView.Legend

        Public Sub Fit()
        End Sub
    End Class

    Public Class SelectedObjects
        Inherits GeoMedia.Coleccion(Of SelectedObject)

        Public Sub Clear()
            Lista.Clear()
        End Sub

        ' The host selects the features of a warehouse with this NINTERNO, in whichever layer.
        Public Sub Add(conexion As PClient.Connection, ninterno As Double)
            For Each capa As DataTable In Leer(conexion.Location).Tables
                For Each fila In capa.Select("NINTERNO = " & ninterno.ToString(Globalization.CultureInfo.InvariantCulture))
                    Lista.Add(New SelectedObject With {.Recordset = New GDO.GRecordset With {.Tabla = capa, .Fila = fila}})
                Next
            Next
        End Sub
    End Class

    Public Class SelectedObject
        Public Property Recordset As GDO.GRecordset
    End Class
End Namespace

Namespace Intergraph.GeoMedia.PCmdMgr
    Public Class GMViewListeners
    End Class
End Namespace

Namespace Intergraph.GeoMedia.PClient
    ' Location is the warehouse file, an Access path, that the host opened, read-only where it says so.
    Public Class Connection
        Public Property Location As String
        Public Property SoloLectura As Boolean

        Public Sub CreateOriginatingPipe(ByRef tuberia As Object)
            tuberia = New OriginatingPipe With {.Conexion = Me}
        End Sub
    End Class

    Public Class OriginatingPipe
        Inherits PPipe.OriginatingPipe
    End Class
End Namespace

Namespace Intergraph.GeoMedia.PPipe
    Public Class OriginatingPipe
        Friend Conexion As PClient.Connection
        Public Property Table As String
        Public Property GeometryFieldName As String

        ' The rows of Table, read now; the recordset writes them back to the warehouse.
        Public ReadOnly Property OutputRecordset As GDO.GRecordset
            Get
                Return New GDO.GRecordset With {.Tabla = Leer(Conexion.Location).Tables(Table), .Archivo = If(Conexion.SoloLectura, Nothing, Conexion.Location)}
            End Get
        End Property
    End Class
End Namespace

Namespace Intergraph.GeoMedia.GDO
    ' The rows of a table, on one of them; with a warehouse file behind it, it is updatable.
    Public Class GRecordset
        Friend Tabla As DataTable, Fila As DataRow, Archivo As String

        Public ReadOnly Property Updatable As Boolean
            Get
                Return Archivo IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property GFields(nombre As String) As GField
            Get
                Return New GField With {.Fila = Fila, .Nombre = nombre}
            End Get
        End Property

        Public Sub AddNew()
            Fila = Tabla.NewRow()
        End Sub

        ' Adds the new row, if any, and saves the warehouse.
        Public Sub Update()
            If Fila.RowState = DataRowState.Detached Then Tabla.Rows.Add(Fila)
            Guardar(Tabla.DataSet, Archivo)
        End Sub
    End Class

    Public Class GField
        Friend Fila As DataRow, Nombre As String

        Public Property Value As Object
            Get
                Return Fila(Nombre)
            End Get
            Set(valor As Object)
                Fila(Nombre) = If(valor, DBNull.Value)
            End Set
        End Property
    End Class
End Namespace

Namespace Intergraph.GeoMedia.PCSS
    Public Class CoordSystemsMgr
        Public ReadOnly Property CoordSystem As New CoordSystem
    End Class

    ' The document's coordinate system; the stand-in keeps coordinates as stored.
    Public Class CoordSystem
    End Class
End Namespace

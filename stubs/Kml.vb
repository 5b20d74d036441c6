' Stand-in for GeoMedia's equijoin pipe, properties, styles, legend and KML publisher (PDBPipe,
' PView), with only what the KML export calls. Nothing is rendered: LoadData does nothing.

Namespace Intergraph.GeoMedia.PDBPipe
    <ProgId("GeoMedia.EquijoinPipe")>
    Public Class EquijoinPipe
        Public Property JoinFieldNames As String(,)
        Public Property LeftRecordset As GDO.GRecordset
        Public Property RightRecordset As GDO.GRecordset

        ' The inner join on each column of JoinFieldNames (row 0 the left field, row 1 the right
        ' one): the left fields first, then the right ones that the left lacks.
        Public ReadOnly Property OutputRecordset As GDO.GRecordset
            Get
                Dim izquierda = LeftRecordset.Tabla, derecha = RightRecordset.Tabla, union As New DataTable
                For Each c In izquierda.Columns.Cast(Of DataColumn).Concat(derecha.Columns.Cast(Of DataColumn))
                    If Not union.Columns.Contains(c.ColumnName) Then union.Columns.Add(c.ColumnName, c.DataType)
                Next
                For Each i As DataRow In izquierda.Rows
                    For Each d As DataRow In derecha.Rows
                        If Enumerable.Range(0, JoinFieldNames.GetLength(1)).All(Function(k) i(JoinFieldNames(0, k)).Equals(d(JoinFieldNames(1, k)))) Then
                            union.Rows.Add(union.Columns.Cast(Of DataColumn).Select(Function(c) If(izquierda.Columns.Contains(c.ColumnName), i(c.ColumnName), d(c.ColumnName))).ToArray())
                        End If
                    Next
                Next
                Return New GDO.GRecordset With {.Tabla = union}
            End Get
        End Property
    End Class

    Public Class EquijoinPipeClass
        Inherits EquijoinPipe
    End Class

    <ProgId("GeoMedia.GMProperty")>
    Public Class GMProperty
        Public Property Name As String
        Public Property Value As Object
    End Class

    ' Expression is a field name.
    <ProgId("GeoMedia.FunctionalAttribute")>
    Public Class FunctionalAttribute
        Public Property Expression As String
    End Class
End Namespace

Namespace Intergraph.GeoMedia.PView
    Public Class StyleDefinition
    End Class

    Public Class StyleService
        Public Sub GetStyle(nombre As String, ByRef estilo As StyleDefinition)
            estilo = New StyleDefinition
        End Sub
    End Class

    ' A list with the Append of the host's collections.
    Public Class Lista(Of T)
        Inherits List(Of T)

        Public Sub Append(elemento As T)
            Add(elemento)
        End Sub
    End Class

    <ProgId("GeoMedia.LegendEntry")>
    Public Class LegendEntry
        Public Property InputRecordset As GDO.GRecordset
        Public Property Title As String
        Public Property Style As StyleDefinition
        Public Property GeometryFieldName As String
        Public ReadOnly Property PropertySet As New Lista(Of PDBPipe.GMProperty)

        Public Sub LoadData()
        End Sub

        Friend Function Propiedad(nombre As String) As Object
            Return PropertySet.Where(Function(p) p.Name = nombre).Select(Function(p) p.Value).FirstOrDefault()
        End Function
    End Class

    Public Class Legend
        Public ReadOnly Property LegendEntries As New Lista(Of LegendEntry)
    End Class

    Public Class PublishToCanvasService
        Public Property CanvasType As String
        Public Property InputCoordSystem As PCSS.CoordSystem
        Public Property InputLegend As Legend
        Public Property OutputDataTarget As String

        ' Writes the legend as KML 2.2: a folder for each entry, named by its title, and in it a
        ' placemark for each record, named by the field of KMLFeatureName, with the record's
        ' attributes when KMLPublishAttributes is True.
        Public Sub Execute()
            If CanvasType <> "kml" Then Throw New NotSupportedException(CanvasType)
            Dim k As XNamespace = "http://www.opengis.net/kml/2.2", documento As New XElement(k + "Document")
            For Each entrada In InputLegend.LegendEntries
                Dim carpeta As New XElement(k + "Folder", New XElement(k + "name", entrada.Title))
                Dim nombre = CType(entrada.Propiedad("KMLFeatureName"), PDBPipe.FunctionalAttribute), tabla = entrada.InputRecordset.Tabla
                For Each fila As DataRow In tabla.Rows
                    Dim marca As New XElement(k + "Placemark")
                    If nombre IsNot Nothing Then marca.Add(New XElement(k + "name", fila(nombre.Expression)))
                    If True.Equals(entrada.Propiedad("KMLPublishAttributes")) Then
                        marca.Add(New XElement(k + "ExtendedData",
                            From c In tabla.Columns.Cast(Of DataColumn) Where c.ColumnName <> entrada.GeometryFieldName
                            Select New XElement(k + "Data", New XAttribute("name", c.ColumnName), New XElement(k + "value", fila(c)))))
                    End If
                    marca.Add(Geometria(k, CStr(fila(entrada.GeometryFieldName))))
                    carpeta.Add(marca)
                Next
                documento.Add(carpeta)
            Next
            Dim kml As New XDocument(New XElement(k + "kml", documento))
            kml.Save(OutputDataTarget)
        End Sub

        ' WKT POINT, LINESTRING or POLYGON (its outer ring) as KML, coordinates as stored.
        Private Shared Function Geometria(k As XNamespace, wkt As String) As XElement
            Dim abre = wkt.IndexOf("("c)
            Dim puntos = wkt.Substring(abre).Trim("("c, ")"c).Split(","c).Select(Function(p) String.Join(",", p.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)))
            Dim coordenadas As New XElement(k + "coordinates", String.Join(" ", puntos))
            Select Case wkt.Substring(0, abre).Trim().ToUpperInvariant()
                Case "POINT" : Return New XElement(k + "Point", coordenadas)
                Case "LINESTRING" : Return New XElement(k + "LineString", coordenadas)
                Case "POLYGON" : Return New XElement(k + "Polygon", New XElement(k + "outerBoundaryIs", New XElement(k + "LinearRing", coordenadas)))
            End Select
            Throw New NotSupportedException(wkt)
        End Function
    End Class
End Namespace

' Storage of the stand-ins: an Access database or a warehouse is kept as a DataSet XML file with its
' schema, at the path that the code names. Drive C: is the folder that UNIDAD_C names, by default
' the C folder beside the program, which the build copies from stubs/C.
Friend Module Almacen

    Function Ruta(camino As String) As String
        If Not camino.StartsWith("C:\", StringComparison.OrdinalIgnoreCase) Then Return camino
        Dim unidad = If(Environment.GetEnvironmentVariable("UNIDAD_C"), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "C"))
        Return Path.Combine(unidad, camino.Substring(3).Replace("\"c, Path.DirectorySeparatorChar))
    End Function

    Function Leer(camino As String) As DataSet
        Dim ds As New DataSet
        ds.ReadXml(Ruta(camino), XmlReadMode.ReadSchema)
        ds.AcceptChanges()
        Return ds
    End Function

    Sub Guardar(ds As DataSet, camino As String)
        ds.WriteXml(Ruta(camino), XmlWriteMode.WriteSchema)
    End Sub
End Module

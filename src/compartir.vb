' Module-wide state shared across the project: a Double value and two GDO recordsets.
Imports Intergraph.GeoMedia.GDO


Module compartir

    Public NInternoSeleccionado As Double
    Public objCrearRS As GRecordset
    Public objRS As GRecordset



End Module

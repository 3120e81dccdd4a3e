''' <summary>
''' An empty class with no fields, properties or methods.
''' </summary>
Class ExcelExporter
End Class

Imports System.Data
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Schema
Imports System.Xml.Serialization
Imports Xunit

Public Class SerializationTests
    <Fact>
    Public Sub SavesAndLoadsAsXmlFileAndCopies()
        Dim ds = Sample.Filled()
        ' GetTempFileName creates the file, and the Finally deletes it even when an assertion
        ' fails.
        Dim path = System.IO.Path.GetTempFileName()
        Try
            ' WriteSchema puts the schema in the same file as the rows, so the file stands on its
            ' own.
            ds.WriteXml(path, XmlWriteMode.WriteSchema)
            Dim loaded As New DataSet18()
            loaded.ReadXml(path)
            Sample.AssertSameRows(ds, loaded)
        Finally
            File.Delete(path)
        End Try

        ' Clone gives the tables with no rows, while Copy gives the rows too. Both must come back
        ' as DataSet18 for the casts to work.
        Dim clone = CType(ds.Clone(), DataSet18)
        For Each table As DataTable In {clone.T_Alumnos, clone.T_Inventario, clone.T_Prestamos, clone.T_Entregas}
            Assert.NotNull(table)
            Assert.Equal(0, table.Rows.Count)
        Next
        Sample.AssertSameRows(ds, CType(ds.Copy(), DataSet18))
    End Sub

    <Theory>
    <InlineData(SchemaSerializationMode.IncludeSchema)>
    <InlineData(SchemaSerializationMode.ExcludeSchema)>
    Public Sub XmlSerializerRoundTripsTheDataSet(mode As SchemaSerializationMode)
        Dim ds = Sample.Filled()
        ' Both schema modes are run, since the mode decides whether the schema is serialized along
        ' with the data.
        ds.SchemaSerializationMode = mode
        Dim serializer As New XmlSerializer(GetType(DataSet18))
        Dim text As New StringWriter()
        serializer.Serialize(text, ds)
        Dim back = CType(serializer.Deserialize(New StringReader(text.ToString())), DataSet18)
        Sample.AssertSameRows(ds, back)
    End Sub

    <Fact>
    Public Sub XmlSerializerRoundTripsOneTableAndAddsTheSchemaOnce()
        Dim books As New DataSet18.T_InventarioDataTable()
        ' Merge fills the standalone table with the sample's two books, so there are rows to
        ' compare.
        books.Merge(Sample.Filled().T_Inventario)
        Dim serializer As New XmlSerializer(GetType(DataSet18.T_InventarioDataTable))
        Dim text As New StringWriter()
        serializer.Serialize(text, books)
        Sample.AssertSameRows(books, CType(serializer.Deserialize(New StringReader(text.ToString())), DataTable))

        Dim schemas As New XmlSchemaSet()
        ' Asking for the schema twice must leave one schema in the set, not two.
        DataSet18.GetTypedDataSetSchema(schemas)
        DataSet18.GetTypedDataSetSchema(schemas)
        Assert.Equal(1, schemas.Count)
    End Sub

    <Theory>
    <InlineData(SchemaSerializationMode.IncludeSchema)>
    <InlineData(SchemaSerializationMode.ExcludeSchema)>
    Public Sub FormatterRoundTripsTheDataSetAndOneTable(mode As SchemaSerializationMode)
        Dim ds = Sample.Filled()
        ds.SchemaSerializationMode = mode
        Sample.AssertSameRows(ds, CType(RoundTrip(ds), DataSet18))
        Dim loans = CType(RoundTrip(ds.T_Prestamos), DataSet18.T_PrestamosDataTable)
        Sample.AssertSameRows(ds.T_Prestamos, loans)
        ' Number 1 is the second sample loan, so this checks a single field value after the
        ' formatter round trip.
        Assert.Equal("Prof. Diaz", loans.FindByNo_Prestamo(1).Entregado_por)
    End Sub

    Private Shared Function RoundTrip(value As Object) As Object
#Disable Warning SYSLIB0011
        Dim formatter As New BinaryFormatter()
        Dim stream As New MemoryStream()
        formatter.Serialize(stream, value)
        ' Rewinds the stream, which Serialize left at its end, so Deserialize reads from the first
        ' byte.
        stream.Position = 0
        Return formatter.Deserialize(stream)
#Enable Warning SYSLIB0011
    End Function
End Class

Option Strict On
Imports Sydadex.Sql
Imports System.Data
Imports System.IO.Compression
Public Module ExtensionesDeStream

    ''' <summary>
    ''' Intenta inferir el esquema de un DataSet en base a un stream XML.
    ''' Por ejemplo, puede utilizarse para cargar esquemas que se hayan
    ''' generado con DataSet.ReadXml sin esquemas explícitos (recurso que
    ''' está obsoleto desde .Net 2.0). Se basa en inferir los tipos con el
    ''' marcador XmlReadMode.InferTypedSchema. También se puede utlizar si
    ''' se proporciona el esquema y los datos están en campos con valores nulos.
    ''' El problema principal es que no es posible distinguir entre campos
    ''' numéricos enteros o reales (produciría campos decimales, double o single
    ''' según el ejemplo). Por otro lado, si los campos fecha tienen datos en el 
    ''' formato usado también en M-Query pueden convertirse en esta clase siempre que
    ''' todos los campos de la fecha usen cuatro dígitos para el año (1988-12-01 pero no 88-12-1).
    ''' Es más recomendable generar los DataSet con XSD y DataSet.WriteXml de manera explícita 
    ''' que inferirlos con este método.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function InferDataset(xml As IO.Stream, schema As IO.FileInfo) As DataSet
        ' A Nothing FileInfo passes Nothing on, so the overload below falls back to inferring
        ' the schema.
        Return xml.InferDataset(schema?.ToStream)
    End Function

    ''' <summary>
    ''' Intenta inferir el esquema de un DataSet en base a un stream XML. Por ejemplo,
    ''' puede utilizarse para cargar esquemas que se hayan generado con DataSet.ReadXml
    ''' sin esquemas explícitos (recurso que está obsoleto desde .Net 2.0). Se basa en
    ''' inferir los tipos con el marcador XmlReadMode.InferTypedSchema. También se puede
    ''' utilizar si se proporciona el esquema y los datos están en campos con valores nulos.
    ''' El problema principal es que no es posible distinguir entre campos
    ''' numéricos enteros o reales (produciría campos decimales, double o single
    ''' según el ejemplo). Por otro lado, si los campos fecha tienen datos en el 
    ''' formato usado también en M-Query pueden convertirse en esta clase siempre que
    ''' todos los campos de la fecha usen cuatro dígitos para el año (1988-12-01 pero no 88-12-1).
    ''' Es más recomendable generar los DataSet con XSD y DataSet.WriteXml de manera explícita 
    ''' que inferirlos con este método.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function InferDataset(xml As IO.Stream, Optional schemaStream As IO.Stream = Nothing) As DataSet
        Dim ds As New DataSet
        If schemaStream Is Nothing Then
            ' Without a schema, types are inferred from the values, so integers and reals
            ' cannot be told apart.
            ds.ReadXml(xml, XmlReadMode.InferTypedSchema)
        Else
            ' The schema has to be loaded before the data. IgnoreSchema then fills the
            ' existing tables and ignores any inline schema in the XML.
            ds.ReadXmlSchema(schemaStream)
            ds.ReadXml(xml, XmlReadMode.IgnoreSchema)
        End If
        Return ds
    End Function

    ''' <summary>
    ''' Carga un DataSet a partir de un stream XML incluyendo el esquema. Es pura conveniencia, porque
    ''' se escribe menos.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function ReadDataset(stream As IO.Stream) As DataSet
        Dim ds As New DataSet
        ' The default read mode uses an inline schema if there is one and infers the structure
        ' otherwise.
        ds.ReadXml(stream)
        Return ds
    End Function

    ''' <summary>
    ''' Produce un array de bytes a partir de un stream de datos.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function ToByteArray(stream As IO.Stream) As Byte()
        If TypeOf stream Is IO.MemoryStream Then
            Using mem = stream.Cast(Of IO.MemoryStream)
                ' MemoryStream.ToArray returns the whole content whatever the current Position
                ' is.
                Return mem.ToArray
            End Using
        ElseIf stream IsNot Nothing Then
            Using mem As New IO.MemoryStream
                ' Copies from the stream's current position to its end, so bytes before that
                ' position are not included.
                stream.CopyToAsync(mem).Wait()
                Return mem.ToArray
            End Using
        Else
            ' A Nothing stream gives Nothing, not an empty array.
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Crea un objeto ZipArchive actualizable sobre el stream proporcionado. El stream queda abierto
    ''' cuando se libera el ZipArchive, por lo que debe cerrarse aparte una vez concluido su uso.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function CreateUpdatableZipArchive(ms As IO.Stream) As ZipArchive
        ' Update mode needs a stream that can be read, written and sought. Passing True keeps
        ' the stream open after the archive is disposed.
        Return New ZipArchive(ms, ZipArchiveMode.Update, True)
    End Function
End Module

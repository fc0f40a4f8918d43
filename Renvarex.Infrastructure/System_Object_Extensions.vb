Imports System.IO
Imports System.Runtime.Serialization.Json
Imports System.Text

Public Module System_Object_Extensions
    ''' <summary>
    ''' Determines if the input value can be parsed into the specified type.
    ''' </summary>
    ''' <typeparam name="T">The output type to parse into.</typeparam>
    ''' <param name="obj">The input object to test.</param>
    ''' <returns>Returns true if the input value can be parsed into the specificed type, false otherwise.</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CanParse(Of T)(ByVal obj As Object) As Boolean
        Try
            ' The converted value is discarded, because only whether ChangeType throws matters.
            ' Nothing passes for reference types but fails for value types.
            Convert.ChangeType(obj, GetType(T))
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Serializes a class into JSON.
    ''' </summary>
    ''' <param name="graph">The class to serialize.</param>
    ''' <returns>The JSON encoding of the class.</returns>
    ''' <remarks>The class must be marked with the 'DataContract' attribute.</remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToJson(graph As Object) As String
        Using stream As New MemoryStream()
            ' The serializer is built for the runtime type, so a derived object is written with
            ' its own contract. A Nothing graph throws here.
            Dim serializer As New DataContractJsonSerializer(graph.GetType())
            serializer.WriteObject(stream, graph)

            ' The serializer writes UTF-8, so the bytes are decoded with the same encoding.
            Return Encoding.UTF8.GetString(stream.ToArray())
        End Using
    End Function
    ''' <summary>
    ''' Serializes an array of classes into JSON.
    ''' </summary>
    ''' <param name="graphArray">The array of classes to serialize.</param>
    ''' <returns>The JSOn encoding of the class array.</returns>
    ''' <remarks>The class must be marked with the 'DataContract' attribute.</remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToJson(graphArray As Object()) As String
        Using stream As New MemoryStream()
            ' Array covariance lets a typed array reach this overload, and GetType still reports
            ' the actual array type, so the serializer is built for its element type.
            Dim serializer As New DataContractJsonSerializer(graphArray.GetType)
            serializer.WriteObject(stream, graphArray)

            Return Encoding.UTF8.GetString(stream.ToArray())
        End Using
    End Function

End Module

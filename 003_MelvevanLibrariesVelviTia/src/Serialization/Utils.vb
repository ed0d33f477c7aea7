Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization
Imports System.Xml.Serialization
Imports System.Xml

Namespace Melvevan.Libraries.VelviTia.Serialization
    Public Class Utils

#Region "Utility Methods"

        ''' <summary>
        ''' Holds the exception from the most recent failed serialization call; it is shared by all
        ''' callers, and most methods reset it to Nothing on entry, so it reflects only the last
        ''' call that touched it.
        ''' </summary>
        Private Shared m_eLastError As [Exception]

        Public Shared ReadOnly Property LastError() As [Exception]
            Get
                Return m_eLastError
            End Get
        End Property

        ''' <summary>
        ''' Serializes to a string, either XML text or Base64 when bBinary is True, and writes it to
        ''' the file; serialization errors are recorded and rethrown, so they propagate out instead
        ''' of producing False.
        ''' </summary>
        Public Shared Function Save(ByVal sFileName As String, ByVal oObj As Object, ByVal bBinary As Boolean) As Boolean
            Dim sStr As String
            Dim bResult As Boolean

            bResult = False

            If bBinary Then
                sStr = Utils.BinarySerializeObject(oObj)
            Else
                sStr = Utils.SerializeObject(oObj)
            End If

            If m_eLastError Is Nothing Then
                System.IO.File.WriteAllText(sFileName, sStr)
                bResult = True
            End If

            Return bResult

        End Function

        ''' <summary>
        ''' Reads the whole file and picks the format from its start: text beginning with an XML
        ''' declaration goes to the XML deserializer, and anything else is decoded as Base64 binary,
        ''' the only path where oBinder applies.
        ''' </summary>
        Public Shared Function Load(Of T)(ByVal sFileName As String, Optional oBinder As SerializationBinder = Nothing) As T

            Dim sStr As String

            Load = Nothing

            Using oReader = New StreamReader(sFileName)
                sStr = oReader.ReadToEnd()

                ' XmlSerializer writing to a StringWriter emits an XML declaration, so files
                ' written by Save with bBinary False take this branch.
                If sStr.StartsWith("<?xml") Then
                    Load = Utils.DeserializeObject(Of T)(sStr)
                Else
                    Load = Utils.BinaryDeserializeObject(Of T)(sStr, oBinder)
                End If
            End Using

        End Function

        ''' <summary>
        ''' Deep copy by a binary round trip through a Base64 string; every object in the graph must
        ''' be serializable by BinaryFormatter.
        ''' </summary>
        Public Shared Function BinaryClone(Of T)(ByVal oObj As Object) As T
            Dim sStr As String

            sStr = Utils.BinarySerializeObject(oObj)

            BinaryClone = Utils.BinaryDeserializeObject(Of T)(sStr)

        End Function

#End Region

#Region "Xml Serialization"

        ''' <summary>
        ''' Returns an empty string for Nothing; otherwise the serializer is built from the runtime
        ''' type, so a derived instance is written with its own members.
        ''' </summary>
        Public Shared Function SerializeObject(ByVal oObj As Object) As String
            Dim sSerialized As String = String.Empty
            Dim oSerializer As XmlSerializer
            Dim oWriter As StringWriter

            oWriter = New StringWriter()

            Try
                m_eLastError = Nothing

                If oObj IsNot Nothing Then
                    oSerializer = New XmlSerializer(oObj.GetType)
                    oSerializer.Serialize(oWriter, oObj)
                    sSerialized = oWriter.ToString()
                End If
            Catch eX As [Exception]
                m_eLastError = eX
                oObj = Nothing
                Throw eX
            End Try

            Return sSerialized

        End Function

        Public Shared Function BinarySerializeObject(ByVal oObj As Object) As String
            Dim sSerialized As String = String.Empty
            Dim oFormatter As BinaryFormatter
            Dim oStream As MemoryStream = Nothing

            Try
                m_eLastError = Nothing

                oStream = New MemoryStream
                oFormatter = New BinaryFormatter
                oFormatter.Serialize(oStream, oObj)
                ' Base64 keeps the binary payload as plain text, so Save can write it with
                ' WriteAllText and Load can read it back.
                sSerialized = Convert.ToBase64String(oStream.ToArray)
            Catch eX As [Exception]
                m_eLastError = eX
                oObj = Nothing
                Throw eX
            Finally
                oStream.Close()
            End Try

            Return sSerialized

        End Function

        ''' <summary>
        ''' An empty or Nothing input returns the default of T without creating a serializer.
        ''' </summary>
        Public Shared Function DeserializeObject(Of T)(ByVal sStr As String) As T
            Dim oDeserialized As T

            oDeserialized = Nothing

            Try
                m_eLastError = Nothing

                If sStr <> "" Then
                    Using oReader = New StringReader(sStr)
                        Dim oSerializer = New XmlSerializer(GetType(T))
                        oDeserialized = oSerializer.Deserialize(oReader)
                    End Using
                End If
            Catch eX As [Exception]
                m_eLastError = eX
                oDeserialized = Nothing
                Throw eX
            End Try

            Return oDeserialized

        End Function

        ''' <summary>
        ''' Non-generic form for when the target type is known only at run time.
        ''' </summary>
        Public Shared Function DeserializeObject(ByVal sStr As String, ByVal oType As Type) As Object

            Dim oDeserialized As Object

            oDeserialized = Nothing

            Try
                m_eLastError = Nothing

                If sStr <> "" Then
                    Using oReader = New StringReader(sStr)
                        Dim oSerializer = New XmlSerializer(oType)
                        oDeserialized = oSerializer.Deserialize(oReader)
                    End Using
                End If
            Catch eX As [Exception]
                m_eLastError = eX
                oDeserialized = Nothing
                Throw eX
            End Try

            Return oDeserialized

        End Function

        ''' <summary>
        ''' Reads from the stream's current position; the stream is left open and remains the
        ''' caller's to dispose.
        ''' </summary>
        Public Shared Function DeserializeObject(Of T)(ByVal oStr As System.IO.Stream) As T
            Try
                m_eLastError = Nothing

                Dim oSerializer = New XmlSerializer(GetType(T))
                DeserializeObject = oSerializer.Deserialize(oStr)
            Catch eX As [Exception]
                m_eLastError = eX
                DeserializeObject = Nothing
                Throw eX
            End Try
        End Function
        <Obsolete("This please use the Generic version of this Method DateTime.Now. DeserializeObject(Of T)(....)", False)>
        Public Shared Function DeserializeObject(ByVal oStr As System.IO.Stream, ByVal oType As Type) As Object
            Dim oSerializer = New XmlSerializer(oType)
            DeserializeObject = oSerializer.Deserialize(oStr)
        End Function

#End Region

#Region "Binary Serialization"

        ''' <summary>
        ''' Decodes Base64 and deserializes, with the optional binder controlling type resolution;
        ''' LastError is not reset first, so an error recorded by an earlier call survives a later
        ''' success here.
        ''' </summary>
        Public Shared Function BinaryDeserializeObject(Of T)(ByVal sStr As String, Optional ByVal oBinder As SerializationBinder = Nothing) As T
            Dim oDeserialized As T
            Dim oStream As MemoryStream = Nothing
            Dim oFormatter As BinaryFormatter

            oDeserialized = Nothing

            Try
                If sStr <> "" Then
                    ' Convert.FromBase64String throws FormatException on text that is not Base64,
                    ' which is then recorded and rethrown below.
                    oStream = New MemoryStream(Convert.FromBase64String(sStr))
                    oFormatter = New BinaryFormatter
                    oFormatter.Binder = oBinder
                    oDeserialized = oFormatter.Deserialize(oStream)
                End If
            Catch eX As [Exception]
                m_eLastError = eX
                oDeserialized = Nothing
                Throw eX
            Finally
                ' The stream is Nothing when the input was empty or decoding failed before it was
                ' created.
                If oStream IsNot Nothing Then
                    oStream.Close()
                End If
            End Try

            Return oDeserialized
        End Function


#End Region
    End Class
End Namespace

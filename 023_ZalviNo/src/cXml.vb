Imports DalnoMex

Class cXml
    ''' <summary>
    ''' The XML is built in memory first, and file_name is created or overwritten only once that
    ''' has worked, so a failed serialization leaves the previous file as it was. Any failure is
    ''' logged and not raised, so callers cannot tell that nothing was saved.
    ''' </summary>
    Shared Sub SerializeObjectToXMLFile(ByVal ObjType As Type, ByVal obj As Object, ByVal file_name As String)
        Try
            Dim serializer As New System.Xml.Serialization.XmlSerializer(ObjType)
            Dim myBuffer As New System.IO.MemoryStream()

            Using myWriter As New System.IO.StreamWriter(myBuffer)
                serializer.Serialize(myWriter, obj)
                myWriter.Close()
            End Using
            System.IO.File.WriteAllBytes(file_name, myBuffer.ToArray())
        Catch ex As Exception
            Utilities.WriteErrorToFile("cXML", "SerializeObjectToXMLFile", Utilities.CommentType._Error, 0, ex.ToString(), 0, False, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' obj is assigned only after Deserialize succeeds, so a missing file or bad XML is logged and
    ''' leaves the caller's obj as it was.
    ''' </summary>
    Shared Sub DeserializeXMLFileToObject(ByVal ObjType As Type, ByRef obj As Object, ByVal file_name As String)
        Try
            Dim MyStreamReader As New System.Xml.Serialization.XmlSerializer(ObjType)
            Using myFileStream As New System.IO.FileStream(file_name, IO.FileMode.Open)
                obj = MyStreamReader.Deserialize(myFileStream)
                myFileStream.Close()
            End Using
        Catch ex As Exception
            Utilities.WriteErrorToFile("cXML", "DeserializeXMLFileToObject", Utilities.CommentType._Error, 0, ex.ToString(), 0, False, "", False)
        End Try
    End Sub

End Class

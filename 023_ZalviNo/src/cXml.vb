Imports DalnoMex

Class cXml
    ''' <summary>
    ''' StreamWriter creates or overwrites file_name. Any failure is logged and not raised, so
    ''' callers cannot tell that nothing was saved.
    ''' </summary>
    Shared Sub SerializeObjectToXMLFile(ByVal ObjType As Type, ByVal obj As Object, ByVal file_name As String)
        Try
            Dim serializer As New System.Xml.Serialization.XmlSerializer(ObjType)

            Using myWriter As New System.IO.StreamWriter(file_name)
                serializer.Serialize(myWriter, obj)
                myWriter.Close()
            End Using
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

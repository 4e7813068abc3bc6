''' <summary>
''' A saved analysis report (.rwa): the report page's body HTML and the summary page's, kept as
''' XML.
''' </summary>
Public Class AnalysisFile
    Public Analysis As String
    Public Results As String

    Public Sub Save(ByVal fileName As String)
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(AnalysisFile))
        Using writer As New System.IO.StreamWriter(fileName)
            serializer.Serialize(writer, Me)
        End Using
    End Sub

    Public Shared Function Load(ByVal fileName As String) As AnalysisFile
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(AnalysisFile))
        Using reader As New System.IO.StreamReader(fileName)
            Return CType(serializer.Deserialize(reader), AnalysisFile)
        End Using
    End Function
End Class

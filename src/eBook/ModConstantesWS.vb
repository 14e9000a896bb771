Namespace eBook
    ''' <summary>Names that CLS_WORKSPACE uses to find a workspace's detail books.</summary>
    Public Module ModConstantesWS
        ''' <summary>Folder, under the current directory, for the temporary XML of a report chain.</summary>
        Public Const LIB_XMLTemp As String = "XMLTemp"
        ''' <summary>File name of that XML; {0} is its base name.</summary>
        Public Const cteSomeXMLTP As String = "{0}.xml"
        ''' <summary>Base name of the XML file, and its root element.</summary>
        Public Const cltxtInfoXML As String = "InfoXML"
        ''' <summary>Table of the chain's XML that holds the printed book, and the column read from it.</summary>
        Public Const cltxtBook As String = "Book"
        Public Const cltxtField2 As String = "Field2"
        ''' <summary>Table of the chain's XML that lists the linked books, and its column holding each block id.</summary>
        Public Const cltxtLinks As String = "Links"
        Public Const cltxtField5 As String = "Field5"
        ''' <summary>The letter that marks a detail book A, B or C inside its DES_BLOQ.</summary>
        Public Const cteDetailA As String = "A"
        Public Const cteDetailB As String = "B"
        Public Const cteDetailC As String = "C"
        ''' <summary>Name (DES_BLOQ) of the block whose header table maps a line to the table prefix of the detail books.</summary>
        Public Const cteb_schA As String = "SCH_A"
        ''' <summary>Part of a detail book's name between its letter and the branch and schema.</summary>
        Public Const cteReptTable As String = "RPT"
    End Module

    ''' <summary>XML files written from text.</summary>
    Public NotInheritable Class CLS_Xml
        ''' <summary>Writes the XML text to the file at path; text that is not XML throws.</summary>
        Public Shared Sub WriteXMLString(ByVal path As String, ByVal text As String)
            Dim doc As New Xml.XmlDocument
            doc.LoadXml(text)
            doc.Save(path)
        End Sub
    End Class
End Namespace

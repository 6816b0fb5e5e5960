''' <summary>
''' Total levels of all receivers of a single point calculation (the _Results.xml file): one
''' IP_Gesammt_Erg per receiver, saved and loaded as XML.
''' </summary>
Public Class Gesammt_Erg_Class
    ''' <summary>
    ''' IP_Liste keeps receiver order: SaveAsXML writes the entries in this order, and LoadXML
    ''' replaces them with the file's IP elements in document order.
    ''' </summary>
    Public IP_Liste As New List(Of IP_Gesammt_Erg)

    Public Sub SaveAsXML(ByVal Path As String, Optional ByVal Projekt_Name As String = "")
        Dim settings As New System.Xml.XmlWriterSettings
        settings.Indent = True
        ' XmlWriter.Create overwrites an existing file at Path. The Using block flushes and closes
        ' it even if writing fails.
        Using writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(Path, settings)
            writer.WriteStartDocument()
            writer.WriteStartElement("Sum_Results")
            writer.WriteElementString("Version", My.Application.Info.Version.ToString)
            writer.WriteElementString("Project_Name", Projekt_Name)
            ' Version, Project_Name and Calculation_Date are written as a header only; LoadXML
            ' never reads them back, and the date uses the current culture's format.
            writer.WriteElementString("Calculation_Date", Now.ToLocalTime().ToString)
            writer.WriteStartElement("Results")
            For Each ip As IP_Gesammt_Erg In IP_Liste
                writer.WriteStartElement("IP")
                writer.WriteElementString("Name", ip.IP_Name)
                writer.WriteElementString("LayerName", ip.LayerName)
                writer.WriteElementString("UID", ip.UID)
                writer.WriteElementString("Ld", XmlConvert.ToString(ip.Ld))
                writer.WriteElementString("Le", XmlConvert.ToString(ip.Le))
                writer.WriteElementString("Ln", XmlConvert.ToString(ip.Ln))
                writer.WriteElementString("Lde", XmlConvert.ToString(ip.Lde))
                writer.WriteElementString("Lden", XmlConvert.ToString(ip.Lden))
                writer.WriteElementString("Z", XmlConvert.ToString(ip.Z))
                writer.WriteElementString("x", XmlConvert.ToString(ip.x))
                writer.WriteElementString("y", XmlConvert.ToString(ip.y))
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
            writer.WriteEndElement()
            writer.WriteEndDocument()
        End Using
    End Sub

    Public Sub LoadXML(ByVal Path As String)
        ' The list is cleared before loading, so a missing child element (where Element returns
        ' Nothing and .Value throws) leaves only the receivers read before it.
        IP_Liste.Clear()
        Dim doc As XDocument = XDocument.Load(Path)
        ' Only Root/Results/IP is read. A file without a Results element throws instead of giving
        ' an empty list.
        For Each e As XElement In doc.Root.Element("Results").Elements("IP")
            Dim ip As New IP_Gesammt_Erg
            ip.IP_Name = e.Element("Name").Value
            ip.LayerName = e.Element("LayerName").Value
            ip.UID = e.Element("UID").Value
            ip.Ld = XmlConvert.ToDouble(e.Element("Ld").Value)
            ip.Le = XmlConvert.ToDouble(e.Element("Le").Value)
            ip.Ln = XmlConvert.ToDouble(e.Element("Ln").Value)
            ip.Lde = XmlConvert.ToDouble(e.Element("Lde").Value)
            ip.Lden = XmlConvert.ToDouble(e.Element("Lden").Value)
            ip.Z = XmlConvert.ToDouble(e.Element("Z").Value)
            ip.x = XmlConvert.ToDouble(e.Element("x").Value)
            ip.y = XmlConvert.ToDouble(e.Element("y").Value)
            IP_Liste.Add(ip)
        Next
    End Sub
End Class

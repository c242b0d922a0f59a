' Holds material property records read from an XML database and hands them out by zero-based
' index. LoadFile parses the document once, sizes the fabric array to the number of Material
' elements under Fabrics and fills one FabricData per element, including transmission, absorption
' and reflection pairs for long wave, short wave and light. The count and index accessors then
' read that state, so callers must load before indexing, since the arrays are unallocated until
' then. The glass and gas accessors work the same way against their own arrays and counts.
Imports System.Xml

Public Class MaterialsFile

    ''' <summary>
    ''' Each count matches its array length; LoadFile sets NumberOfFabrics to the node count and
    ''' sizes FabricsArray to hold exactly that many entries.
    ''' </summary>
    Private NumberOfFabrics
    Private FabricsArray() As FabricData
    Private NumberOfGlasses
    Private GlassesArray() As GlassData
    Private NumberOfGases
    Private GasesArray() As GasData

    Sub New()

    End Sub

    ''' <summary>
    ''' Before LoadFile runs the count is unset and comes back as 0.
    ''' </summary>
    Public Function NumOfFabrics() As Integer
        Return NumberOfFabrics
    End Function

    ''' <summary>
    ''' ID is zero-based, from 0 to NumOfFabrics() - 1; anything outside raises
    ''' IndexOutOfRangeException, and a call before LoadFile fails because the array is not yet
    ''' allocated.
    ''' </summary>
    Public Function Fabrics(ByVal ID As Integer) As FabricData
        Return FabricsArray(ID)

    End Function

    Public Function NumOfGlasses() As Integer
        Return NumberOfGlasses
    End Function

    ''' <summary>
    ''' Same indexing rule as Fabrics, applied to the glass array and NumOfGlasses.
    ''' </summary>
    Public Function Glasses(ByVal ID As Integer) As GlassData
        Return GlassesArray(ID)

    End Function

    Public Function NumOfGases() As Integer
        Return NumberOfGases
    End Function

    Public Function Gases(ByVal ID As Integer) As GasData
        Return GasesArray(ID)

    End Function

    ''' <summary>
    ''' Returns True once every fabric is stored and False when the root element is missing; a
    ''' missing or malformed file makes Load throw, and that exception reaches the caller.
    ''' </summary>
    Public Function LoadFile(ByVal FileName As String)
        ' This function loads in the materials file

        Dim Node As XmlNode, NodeList As XmlNodeList
        Dim xmlData As New XmlDocument
        Dim Count As Integer

        ' With no resolver, external resources referenced by the document are not fetched during
        ' Load.
        xmlData.XmlResolver = Nothing
        xmlData.Load(FileName)

        If xmlData Is Nothing Then
            MsgBox("Error - Cannot Open Materials Database", MsgBoxStyle.Critical, "File Open Error")
            Return False
        ElseIf xmlData.SelectSingleNode("PellenexETAMaterialData") Is Nothing Then
            ' A readable file whose top-level element is not the expected root is rejected with
            ' the same message, and any previously loaded data stays in place.
            MsgBox("Error - Cannot Open Materials Database", MsgBoxStyle.Critical, "File Open Error")
            Return False
        Else

            ' Load in the Fabrics Nodes List
            NodeList = xmlData.SelectNodes("PellenexETAMaterialData/Fabrics/Material")
            NumberOfFabrics = NodeList.Count
            ' ReDim takes an upper bound, so 3 Material nodes give slots 0 to 2, and 0 nodes give
            ' an empty array with a bound of -1.
            ReDim FabricsArray(NumberOfFabrics - 1)

            Dim NewFabric As FabricData
            Dim RadCoeffNode As XmlNode

            Count = 0
            ' Count advances once per node, so the array order follows document order and an ID
            ' maps to the Nth Material element.
            For Each Node In NodeList

                NewFabric = New FabricData

                ' Any missing attribute or element makes GetNamedItem or SelectSingleNode return
                ' Nothing and the following .Value throws; the count is already set by then, so
                ' later slots would stay Nothing.
                NewFabric.Description = Node.Attributes.GetNamedItem("Description").Value
                ' The four scalar properties are read by position, so the first four child nodes
                ' must appear in this order: conductivity, specific heat, density and vapour
                ' resistivity.
                NewFabric.ThermalConductivity = Node.ChildNodes.Item(0).InnerText
                NewFabric.SpecificHeat = Node.ChildNodes.Item(1).InnerText
                NewFabric.Density = Node.ChildNodes.Item(2).InnerText
                NewFabric.VapourResistivity = Node.ChildNodes.Item(3).InnerText

                ' Get Radiation Coefficients - uses the RadCoeffNode to step through the xml data
                RadCoeffNode = Node.SelectSingleNode("RadiationCoefficients").SelectSingleNode("ThermalLongWave").SelectSingleNode("Transmission")
                ' Each coefficient element carries an Out and an In attribute, stored as a pair of
                ' fields.
                NewFabric.LW_Tra_Out = RadCoeffNode.Attributes.GetNamedItem("Out").Value
                NewFabric.LW_Tra_In = RadCoeffNode.Attributes.GetNamedItem("In").Value
                RadCoeffNode = Node.SelectSingleNode("RadiationCoefficients").SelectSingleNode("ThermalLongWave").SelectSingleNode("Absorption")
                ' The long-wave Absorption values are stored in the LW_Ems fields.
                NewFabric.LW_Ems_Out = RadCoeffNode.Attributes.GetNamedItem("Out").Value
                NewFabric.LW_Ems_In = RadCoeffNode.Attributes.GetNamedItem("In").Value
                RadCoeffNode = Node.SelectSingleNode("RadiationCoefficients").SelectSingleNode("ThermalLongWave").SelectSingleNode("Reflection")
                NewFabric.LW_Ref_Out = RadCoeffNode.Attributes.GetNamedItem("Out").Value
                NewFabric.LW_Ref_In = RadCoeffNode.Attributes.GetNamedItem("In").Value

                ' Get Radiation Coefficients - uses the RadCoeffNode to step through the xml data
                RadCoeffNode = Node.SelectSingleNode("RadiationCoefficients").SelectSingleNode("ThermalShortWave").SelectSingleNode("Transmission")
                NewFabric.SW_Tra_Out = RadCoeffNode.Attributes.GetNamedItem("Out").Value
                NewFabric.SW_Tra_In = RadCoeffNode.Attributes.GetNamedItem("In").Value
                RadCoeffNode = Node.SelectSingleNode("RadiationCoefficients").SelectSingleNode("ThermalShortWave").SelectSingleNode("Absorption")
                NewFabric.SW_Abs_Out = RadCoeffNode.Attributes.GetNamedItem("Out").Value
                NewFabric.SW_Abs_In = RadCoeffNode.Attributes.GetNamedItem("In").Value
                RadCoeffNode = Node.SelectSingleNode("RadiationCoefficients").SelectSingleNode("ThermalShortWave").SelectSingleNode("Reflection")
                NewFabric.SW_Ref_Out = RadCoeffNode.Attributes.GetNamedItem("Out").Value
                NewFabric.SW_Ref_In = RadCoeffNode.Attributes.GetNamedItem("In").Value

                ' Get Radiation Coefficients - uses the RadCoeffNode to step through the xml data
                RadCoeffNode = Node.SelectSingleNode("RadiationCoefficients").SelectSingleNode("Light").SelectSingleNode("Transmission")
                NewFabric.Light_Tra_Out = RadCoeffNode.Attributes.GetNamedItem("Out").Value
                NewFabric.Light_Tra_In = RadCoeffNode.Attributes.GetNamedItem("In").Value
                RadCoeffNode = Node.SelectSingleNode("RadiationCoefficients").SelectSingleNode("Light").SelectSingleNode("Absorption")
                NewFabric.Light_Abs_Out = RadCoeffNode.Attributes.GetNamedItem("Out").Value
                NewFabric.Light_Abs_In = RadCoeffNode.Attributes.GetNamedItem("In").Value
                RadCoeffNode = Node.SelectSingleNode("RadiationCoefficients").SelectSingleNode("Light").SelectSingleNode("Reflection")
                NewFabric.Light_Ref_Out = RadCoeffNode.Attributes.GetNamedItem("Out").Value
                NewFabric.Light_Ref_In = RadCoeffNode.Attributes.GetNamedItem("In").Value

                ' Source is read last, so a fabric without it throws only after all its
                ' coefficients have been parsed.
                NewFabric.Source = Node.Attributes.GetNamedItem("Source").Value

                FabricsArray(Count) = NewFabric
                Count += 1

            Next

            Return True
        End If

    End Function

    ''' <summary>
    ''' Runs NodeName as an XPath relative to start_at_node and returns the matched node's Value, or
    ''' an empty string when nothing matches.
    ''' </summary>
    Private Function GetNodeValue(ByVal start_at_node As XmlNode, ByVal NodeName As String)
        Dim return_value As Object
        Dim found_node As XmlNode = start_at_node.SelectSingleNode(NodeName)

        If found_node Is Nothing Then
            return_value = ""
        Else
            return_value = found_node.Value
        End If

        GetNodeValue = return_value
    End Function

End Class

' Saves a project and all its cases to an XML file and loads them back, using the System.Xml DOM.
' SaveProjectXML builds a PDAProject root element holding the project fields and one Case element
' per entry of Cases, which WriteCase fills through CreateNode. OpenProjectXML loads the file,
' clears current data with ResetData, restores the project fields, then for each Case element
' calls AddCase and fills the new entry with ReadCase, which reads values through GetNodeValue.
' Every element name WriteCase writes must match the name ReadCase looks for. Option Strict Off
' lets the text that GetNodeValue returns be assigned straight to numeric and Boolean fields by
' implicit late-bound conversion.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.ControlChars
Imports System.Xml


Module modFile
	
	''' <summary>
	''' Builds the whole document in memory and writes it only at the end, so nothing reaches disk
	''' until every case has been serialised. There is no error handler, so an exception from
	''' WriteCase or Save propagates to the caller and True is returned only after a successful
	''' save.
	''' </summary>
	Public Function SaveProjectXML(ByVal FileName As String) As Boolean
		Dim xml_document As XmlDocument
		Dim xml_node, case_node As XmlNode
		Dim my_case As Integer
		
		
		' Create a new XmlDocument
		xml_document = New XmlDocument
		
		' Add some nodes.
		xml_node = xml_document.CreateElement("PDAProject")
		' The single root element; every other element is created under it, and OpenProjectXML
		' reads from DocumentElement.
		xml_document.AppendChild(xml_node)
		
		' Project-level values become direct text children of the root, which OpenProjectXML reads
		' back by the same names.
		CreateNode(xml_node, "ProjectReference", MyProject.ProjectReference)
        CreateNode(xml_node, "JobNumber", MyProject.JobNumber)
        CreateNode(xml_node, "PDAProject", MyProject.PDAProject)
        CreateNode(xml_node, "CreatedDate", MyProject.CreatedDate)
        CreateNode(xml_node, "Client", MyProject.Client)
        CreateNode(xml_node, "Description", MyProject.Description)
		
		' With NumOfCases = 0 the loop below runs from 0 To -1 and writes no Case elements,
		' leaving only the project fields.
		CreateNode(xml_node, "NumOfCases", NumOfCases)
		
		' Case elements are written in index order, and the loader adds cases in document order,
		' so the order of the cases survives a save and reload.
		For my_case = 0 To NumOfCases - 1
			case_node = xml_document.CreateElement("Case")
			xml_node.AppendChild(case_node)
			WriteCase(xml_document, case_node, Cases(my_case))
			
		Next 
		
		' XmlDocument.Save overwrites any existing file at FileName.
		xml_document.Save(FileName)
		
        SaveProjectXML = True
    End Function
	
	
    ''' <summary>
    ''' Finds the document through parent.OwnerDocument, so it works at any depth without the
    ''' document being passed in. CStr turns the value into the element's text; Booleans become
    ''' "True" or "False", which the reader converts back.
    ''' </summary>
    Private Sub CreateNode(ByVal parent As XmlNode, ByVal NodeName As String, ByVal NodeValue As Object)
        Dim xml_node As XmlNode
        xml_node = parent.OwnerDocument.CreateElement(NodeName)
        xml_node.InnerText = CStr(NodeValue)
        parent.AppendChild(xml_node)
    End Sub


	''' <summary>
	''' Writes one case in a fixed layout. Repeated groups get numbered element names (Surface0 to
	''' Surface5, Layer n, GainType0 to GainType2, Month0 to Month11, Hour0 to Hour23), and ReadCase
	''' finds them again by those names or by position.
	''' </summary>
	Private Sub WriteCase(ByVal xml_document As XmlDocument, ByVal case_node As XmlNode, ByVal CaseData As CaseData)
        Dim xml_node As XmlNode
		Dim surface_constr_node, constr_layer_node, gain_type_node, ca_gain_node, vent_rate_node, tao_node, tair_node As XmlNode
		Dim i, j As Integer
		Dim clidat_node, construction_node As XmlNode
	
	
        CreateNode(case_node, "CaseName", CaseData.CaseName)
        CreateNode(case_node, "CreatedBy", CaseData.CreatedBy)
		CreateNode(case_node, "Date",  CaseData.CaseDate)
		
		CreateNode(case_node, "sngCalcMode", CaseData.sngCalcMode)
		
		CreateNode(case_node, "PDALength", CaseData.PDALength)
		CreateNode(case_node, "PDADepth", CaseData.PDADepth)
		CreateNode(case_node, "PDAHeight", CaseData.PDAHeight)
		' Only element 0 of PDAOrientation is saved, and ReadCase restores only that element.
		CreateNode(case_node, "PDAOrientation",CaseData.PDAOrientation(0))
		CreateNode(case_node, "GroundReflectance", CaseData.GroundReflectance)
		' The turbidity class is stored under the name Turbidity rather than its field name;
		' ReadCase reads the same name.
		CreateNode(case_node, "Turbidity", CaseData.intTurbClass)
		CreateNode(case_node, "sngIAMWARM", CaseData.sngIAMWARM)
		CreateNode(case_node, "sngClimateChange", CaseData.sngClimateChange)
		
		' Six surfaces, indices 0 to 5, each get their own SurfaceN element holding that surface's
		' wall, window, shading and blind values.
		For i = 0 To 5
			surface_constr_node = xml_document.CreateElement("Surface" & i)
			case_node.AppendChild(surface_constr_node)
			
			CreateNode(surface_constr_node, "sngIAMEXT", CaseData.sngIAMEXT(i))
			CreateNode(surface_constr_node, "NLAY_in", CaseData.NLAY_in(i))
			CreateNode(surface_constr_node, "sngAWall", CaseData.sngAWall(i))
			CreateNode(surface_constr_node, "sngUValue", CaseData.sngUValue(i))
			CreateNode(surface_constr_node, "sngYValue", CaseData.sngYValue(i))
			CreateNode(surface_constr_node, "sngLagY", CaseData.sngLagY(i))
			CreateNode(surface_constr_node, "sngDFact", CaseData.sngDFact(i))
			CreateNode(surface_constr_node, "sngLagDFact", CaseData.sngLagDFact(i))
			CreateNode(surface_constr_node, "sngSF", CaseData.sngSF(i))
			CreateNode(surface_constr_node, "sngSFLag", CaseData.sngSFLag(i))
			CreateNode(surface_constr_node, "sngArealHeatCap", CaseData.sngArealHeatCap(i))
			CreateNode(surface_constr_node, "sngKVAL", CaseData.sngKVAL(i))
			CreateNode(surface_constr_node, "sngSWAbsorb", CaseData.sngSWAbsorb(i))
			CreateNode(surface_constr_node, "intSurfaceConstruction", CaseData.intSurfaceConstruction(i))
			
			' The layer count runs from 1 but array slots and element names are zero-based. Since
			' & binds looser than -, "Layer" & j - 1 gives "Layer0" for j = 1. With NLAY_in = 3
			' this writes Layer0 to Layer2 from slots (i,0) to (i,2); with 0 it writes no layers.
			For j = 1 To CaseData.NLAY_in(i)
				constr_layer_node = xml_document.CreateElement("Layer" & j - 1)
				surface_constr_node.AppendChild(constr_layer_node)
				
				CreateNode(constr_layer_node, "intWallMaterialID", CaseData.intWallMaterialID(i, j - 1))
				CreateNode(constr_layer_node, "sngThickness", CaseData.sngThickness(i, j - 1))
			Next 
			
			CreateNode(surface_constr_node, "boolContainsWindow", CaseData.boolContainsWindow(i))
			CreateNode(surface_constr_node, "sngWindowArea", CaseData.sngWindowArea(i))
			CreateNode(surface_constr_node, "sngWindowLength", CaseData.sngWindowLength(i))
			CreateNode(surface_constr_node, "sngWindowHeight", CaseData.sngWindowHeight(i))
			CreateNode(surface_constr_node, "intWindowMult", CaseData.intWindowMult(i))
			CreateNode(surface_constr_node, "sngSFGlass", CaseData.sngSFGlass(i))
			CreateNode(surface_constr_node, "sngSFDelGl", CaseData.sngSFDelGl(i))
			CreateNode(surface_constr_node, "intGlazingType", CaseData.intGlazingType(i))
			CreateNode(surface_constr_node, "sngGlazingUValue", CaseData.sngGlazingUValue(i))
			CreateNode(surface_constr_node, "snggValue", CaseData.snggValue(i))
			CreateNode(surface_constr_node, "intGLASS_NLAY", CaseData.intGLASS_NLAY(i))
			' Shading values come from sngPDA_SHD(k, 0, i) with k = 0 to 5, 7 and 8; k = 6 and any
			' second index other than 0 are neither written nor read.
			CreateNode(surface_constr_node, "sngleftfindepth", CaseData.sngPDA_SHD(0, 0, i))
			CreateNode(surface_constr_node, "sngleftfindist", CaseData.sngPDA_SHD(1, 0, i))
			CreateNode(surface_constr_node, "sngrightfindepth", CaseData.sngPDA_SHD(2, 0, i))
			CreateNode(surface_constr_node, "sngrightfindist", CaseData.sngPDA_SHD(3, 0, i))
			CreateNode(surface_constr_node, "sngoverhangdepth", CaseData.sngPDA_SHD(4, 0, i))
			CreateNode(surface_constr_node, "sngoverhangdist", CaseData.sngPDA_SHD(5, 0, i))
			CreateNode(surface_constr_node, "sngsilldepth", CaseData.sngPDA_SHD(7, 0, i))
			CreateNode(surface_constr_node, "sngsilldist", CaseData.sngPDA_SHD(8, 0, i))
			
			CreateNode(surface_constr_node, "intBlindType", CaseData.intBlindType(i))
			CreateNode(surface_constr_node, "sngIAMEXTBlind", CaseData.sngIAMEXTBlind(i))
			CreateNode(surface_constr_node, "sngBlindWidth", CaseData.sngBlindWidth(i))
			CreateNode(surface_constr_node, "sngBlindSpacing", CaseData.sngBlindSpacing(i))
			CreateNode(surface_constr_node, "sngBlindAngle", CaseData.sngBlindAngle(i))
			
		Next 
		
		' The blind level is a single case-wide value, written once after the per-surface loop.
		CreateNode(case_node, "intBlindLevel", CaseData.intBlindLevel)
		CreateNode(case_node, "sngBlindLevel", CaseData.sngBlindLevel)
		
		' Three gain types, each with its own GainTypeN element.
		For i = 0 To 2
			gain_type_node = xml_document.CreateElement("GainType" & i)
			case_node.AppendChild(gain_type_node)
			
			CreateNode(gain_type_node, "intGain", CaseData.intGain(i))
			CreateNode(gain_type_node, "intGainsOn", CaseData.intGainsOn(i))
			CreateNode(gain_type_node, "intGainsOff", CaseData.intGainsOff(i))
			CreateNode(gain_type_node, "sngGainPower", CaseData.sngGainPower(i))
			
		Next 
		
		CreateNode(case_node, "sngMetabolism", CaseData.sngMetabolism)
		CreateNode(case_node, "sngPcgRad", CaseData.sngPcgRad)
		CreateNode(case_node, "sngPlantSetPoint", CaseData.sngPlantSetPoint)
		CreateNode(case_node, "intPlantOn", CaseData.intPlantOn)
		CreateNode(case_node, "intPlantOff", CaseData.intPlantOff)
		CreateNode(case_node, "intPlantType", CaseData.intPlantType)
		CreateNode(case_node, "sngPlantPcgRad", CaseData.sngPlantPcgRad)
		
		ca_gain_node = xml_document.CreateElement("CAGain")
		case_node.AppendChild(ca_gain_node)
		' 24 hourly values, Hour0 to Hour23. ReadCase reads these by child position, not by name,
		' so they must stay in this order and count.
		For i = 0 To 23
			CreateNode(ca_gain_node, "Hour" & i, CaseData.sngCAGain(i))
		Next 
		
		CreateNode(case_node, "intTightness", CaseData.intTightness)
		
		CreateNode(case_node, "sngInfiltration", CaseData.sngInfiltration)
		CreateNode(case_node, "sngFreshAir", CaseData.sngFreshAir)
		CreateNode(case_node, "intVent", CaseData.intVent)
		CreateNode(case_node, "sngMaxVentRate", CaseData.sngMaxVentRate)
		CreateNode(case_node, "intVentOn", CaseData.intVentOn)
		CreateNode(case_node, "intVentOff", CaseData.intVentOff)
		
		vent_rate_node = xml_document.CreateElement("VentRate")
		case_node.AppendChild(vent_rate_node)
		For i = 0 To 23
			CreateNode(vent_rate_node, "Hour" & i, CaseData.sngVentRate(i))
		Next 
		
		tao_node = xml_document.CreateElement("TAO")
		case_node.AppendChild(tao_node)
		For i = 0 To 23
			CreateNode(tao_node, "Hour" & i, CaseData.myTEXTout(i))
		Next 
		
		tair_node = xml_document.CreateElement("TAIR")
		case_node.AppendChild(tair_node)
		For i = 0 To 23
			CreateNode(tair_node, "Hour" & i, CaseData.myTAIRSSWout(i))
		Next 
		
        CreateNode(case_node, "IsCustomClimateData", CaseData.IsCustomClimateData)
        CreateNode(case_node, "ClimateDataIndex", CaseData.ClimateDataIndex)
        CreateNode(case_node, "Month", CaseData.Month)

        ' Writes only the first NumOfCliDats climate entries. CliDat is indexed (month, entry),
        ' and the per-entry values (name, altitude, latitude and the like) are taken from month
        ' row 0.
        For i = 0 To (CaseData.NumOfCliDats - 1)
            clidat_node = xml_document.CreateElement("ClimateData")
            case_node.AppendChild(clidat_node)
            CreateNode(clidat_node, "Name", CaseData.CliDat(0, i).Name)
            CreateNode(clidat_node, "Editable", CaseData.CliDat(0, i).Editable)
            CreateNode(clidat_node, "Altitude", CaseData.CliDat(0, i).Altitude)
            CreateNode(clidat_node, "GroundTemp", CaseData.CliDat(0, i).GroundTemp)
            CreateNode(clidat_node, "warmGroundTemp", CaseData.CliDat(0, i).warmGroundTemp)
            CreateNode(clidat_node, "Latitude", CaseData.CliDat(0, i).Latitude)

            ' Twelve month children, Month0 to Month11, each holding the temperature and solar
            ' values of CliDat(j, i).
            For j = 0 To 11
                xml_node = xml_document.CreateElement("Month" & j)
                clidat_node.AppendChild(xml_node)
                CreateNode(xml_node, "MinDryBulb", CaseData.CliDat(j, i).MinDryBulb)
                CreateNode(xml_node, "TimeMinDryBulb", CaseData.CliDat(j, i).TimeMinDryBulb)
                CreateNode(xml_node, "MaxDryBulb", CaseData.CliDat(j, i).MaxDryBulb)
                CreateNode(xml_node, "TimeMaxDryBulb", CaseData.CliDat(j, i).TimeMaxDryBulb)

                CreateNode(xml_node, "warmMinDryBulb", CaseData.CliDat(j, i).warmMinDryBulb)
                CreateNode(xml_node, "warmTimeMinDryBulb", CaseData.CliDat(j, i).warmTimeMinDryBulb)
                CreateNode(xml_node, "warmMaxDryBulb", CaseData.CliDat(j, i).warmMaxDryBulb)
                CreateNode(xml_node, "warmTimeMaxDryBulb", CaseData.CliDat(j, i).warmTimeMaxDryBulb)

                CreateNode(xml_node, "DirectSolarFactor", CaseData.CliDat(j, i).DirectSolarFactor)
                CreateNode(xml_node, "DiffuseSolarFactor", CaseData.CliDat(j, i).DiffuseSolarFactor)
                CreateNode(xml_node, "Cloudiness", CaseData.CliDat(j, i).Cloudiness)
            Next
        Next


        ' Entries below intNoDefaultConstructions are skipped, so only user-added constructions
        ' are saved. For example, with 5 defaults and 7 entries, indices 5 and 6 are written.
        ' ReadCase appends them again starting at the same index.
        For i = intNoDefaultConstructions To CaseData.Constructions.Count - 1
            construction_node = xml_document.CreateElement("ConstructionData")
            case_node.AppendChild(construction_node)

            CreateNode(construction_node, "Name", CaseData.Constructions(i).Name)
            CreateNode(construction_node, "IsInternal", CaseData.Constructions(i).IsInternal)
            CreateNode(construction_node, "IsWall", CaseData.Constructions(i).IsWall)
            CreateNode(construction_node, "IsUYConstruction", CaseData.Constructions(i).IsUYConstruction)
            CreateNode(construction_node, "UConstruction", CaseData.Constructions(i).UConstruction)
            CreateNode(construction_node, "YConstruction", CaseData.Constructions(i).YConstruction)
            ' Only NumLayers(0) is stored; ReadCase rebuilds NumLayers(1) from it or from the UY
            ' rule.
            CreateNode(construction_node, "NumLayers", CaseData.Constructions(i).NumLayers(0))

            For j = 0 To CaseData.Constructions(i).NumLayers(0) - 1
                constr_layer_node = xml_document.CreateElement("Layer" & j)
                construction_node.AppendChild(constr_layer_node)

                CreateNode(constr_layer_node, "ConstElemID", CaseData.Constructions(i).ConstrElemID(j))
                ' Thickness indices are (layer, wall 0 / ceiling 1, internal 0 / external 1), as
                ' the element names show.
                CreateNode(constr_layer_node, "ThicknessWallInt", CaseData.Constructions(i).Thickness(j, 0, 0))
                CreateNode(constr_layer_node, "ThicknessCeilInt", CaseData.Constructions(i).Thickness(j, 1, 0))
                CreateNode(constr_layer_node, "ThicknessWallExt", CaseData.Constructions(i).Thickness(j, 0, 1))
                CreateNode(constr_layer_node, "ThicknessCeilExt", CaseData.Constructions(i).Thickness(j, 1, 1))
            Next

        Next

    End Sub
	
	''' <summary>
	''' Returns False when any case fails to load. By then ResetData has already run and the cases
	''' read so far stay in Cases, and RefreshList is not called.
	''' </summary>
	Public Function OpenProjectXML(ByVal FileName As String) As Boolean
		Dim xml_document As New XmlDocument
		Dim case_xml_node As XmlNode
		Dim case_number As Integer
        Dim xml_node As XmlNode
		Dim case_xml_nodes As XmlNodeList
		
		' Clearing the resolver stops Load from fetching external resources such as DTDs or
		' external entities referenced by the file.
		xml_document.XmlResolver = Nothing
		' Load throws on a missing file or malformed XML; nothing here catches that, so the
		' exception goes to the caller.
		xml_document.Load((FileName))
		
		If xml_document Is Nothing Then
			MsgBox("Error - incorrect file name", MsgBoxStyle.Critical, "File Open Error")
			OpenProjectXML = False
			Exit Function
		End If
		
		' Load the XML tree.
		xml_node = xml_document.DocumentElement
		
		' Clearing first makes the loaded cases replace the current project instead of being
		' merged into it.
		ResetData() 'clear everything!!
		
		'put project stuff in here
		MyProject.ProjectReference = GetNodeValue(xml_node, "ProjectReference")
        MyProject.JobNumber = GetNodeValue(xml_node, "JobNumber")
        MyProject.PDAProject = GetNodeValue(xml_node, "PDAProject")
        MyProject.CreatedDate = GetNodeValue(xml_node, "CreatedDate")
        MyProject.Client = GetNodeValue(xml_node, "Client")
        MyProject.Description = GetNodeValue(xml_node, "Description")
		
		' Matches only Case elements that are direct children of the root, in document order.
		case_xml_nodes = xml_node.SelectNodes("Case")
		
		For Each case_xml_node In case_xml_nodes
			
			' AddCase returns the index into Cases that the case data is read into. Any exception
			' from AddCase or ReadCase, such as a missing element or text that will not convert to
			' a number, ends the whole load with False.
			Try 'might thinks there's a pre-existing case name with the same case name
				case_number = AddCase(GetNodeValue(case_xml_node, "CaseName"))
				ReadCase(xml_document, case_xml_node, Cases(case_number))
				' Each loaded case is marked so that its case form is not shown.
				Cases(case_number).CaseFormShow = False
				
			Catch 
				OpenProjectXML = False
				Exit Function
			End Try
		Next case_xml_node
		
		' The case manager list is refreshed once, after every case has loaded.
		myfrmCaseManager.RefreshList()
		OpenProjectXML = True
	End Function
	
	''' <summary>
	''' Looks up NodeName as a relative XPath, so it finds a direct child of start_at_node and
	''' returns the first match's InnerText. A missing element returns "". Assigning "" to a numeric
	''' or Boolean field then throws, while a String field just gets empty text. If start_at_node is
	''' Nothing, the SelectSingleNode call throws.
	''' </summary>
	Public Function GetNodeValue(ByVal start_at_node As XmlNode, ByVal NodeName As String) As Object
		'return the data stored at the node named "NodeName"
		Dim xml_node As XmlNode
		
		xml_node = start_at_node.SelectSingleNode(NodeName)
		If xml_node Is Nothing Then
            GetNodeValue = ""
		Else
            GetNodeValue = xml_node.InnerText
		End If
	End Function
	
	
    ''' <summary>
    ''' Mirrors WriteCase. Scalar values are found by element name, so their order in the file does
    ''' not matter. The four hourly arrays are read by child position, and each numbered group
    ''' element (SurfaceN, GainTypeN, MonthN, Layer n) must exist, or GetNodeValue is called on
    ''' Nothing and throws.
    ''' </summary>
    Public Sub ReadCase(ByVal xml_document As XmlDocument, ByVal CaseNode As XmlNode, ByVal CaseVar As CaseData)
        Dim xml_node As XmlNode
        Dim xml_clidat_nodes As XmlNodeList
        Dim xml_GainType, xml_construction As XmlNode
        Dim constr_data_nodes As XmlNodeList
        Dim a_node As XmlNode
        Dim i, j, index_number As Integer
        Dim xml_surface, xml_month As XmlNode
	
	
		' The climate selection values are read before the custom climate entries are added below.
		CaseVar.IsCustomClimateData = GetNodeValue(CaseNode, "IsCustomClimateData")
		CaseVar.ClimateDataIndex = GetNodeValue(CaseNode, "ClimateDataIndex")
		CaseVar.Month = GetNodeValue(CaseNode, "Month")
		
		xml_clidat_nodes = CaseNode.SelectNodes("ClimateData")
		
		For Each xml_node In xml_clidat_nodes
			
			' AddCustomCliDat's return value is one more than the column used here; for example, a
			' return of 1 fills column 0 of CliDat.
			index_number = CaseVar.AddCustomCliDat(GetNodeValue(xml_node, "Name")) - 1
			' As in WriteCase, the per-entry values go into month row 0 only.
			CaseVar.CliDat(0, index_number).Editable = GetNodeValue(xml_node, "Editable")
			CaseVar.CliDat(0, index_number).Altitude = GetNodeValue(xml_node, "Altitude")
			CaseVar.CliDat(0, index_number).GroundTemp = GetNodeValue(xml_node, "GroundTemp")
			CaseVar.CliDat(0, index_number).warmGroundTemp = GetNodeValue(xml_node, "warmGroundTemp")
			CaseVar.CliDat(0, index_number).Latitude = GetNodeValue(xml_node, "Latitude")
			
			For j = 0 To 11
				' If MonthN is missing, xml_month is Nothing and the GetNodeValue calls below
				' throw.
				xml_month = xml_node.SelectSingleNode("Month" & j)
				CaseVar.CliDat(j, index_number).MinDryBulb = GetNodeValue(xml_month, "MinDryBulb")
				CaseVar.CliDat(j, index_number).TimeMinDryBulb = GetNodeValue(xml_month, "TimeMinDryBulb")
				CaseVar.CliDat(j, index_number).MaxDryBulb = GetNodeValue(xml_month, "MaxDryBulb")
				CaseVar.CliDat(j, index_number).TimeMaxDryBulb = GetNodeValue(xml_month, "TimeMaxDryBulb")
				
				CaseVar.CliDat(j, index_number).warmMinDryBulb = GetNodeValue(xml_month, "warmMinDryBulb")
				CaseVar.CliDat(j, index_number).warmTimeMinDryBulb = GetNodeValue(xml_month, "warmTimeMinDryBulb")
				CaseVar.CliDat(j, index_number).warmMaxDryBulb = GetNodeValue(xml_month, "warmMaxDryBulb")
				CaseVar.CliDat(j, index_number).warmTimeMaxDryBulb = GetNodeValue(xml_month, "warmTimeMaxDryBulb")
				
				CaseVar.CliDat(j, index_number).DirectSolarFactor = GetNodeValue(xml_month, "DirectSolarFactor")
				CaseVar.CliDat(j, index_number).DiffuseSolarFactor = GetNodeValue(xml_month, "DiffuseSolarFactor")
				CaseVar.CliDat(j, index_number).Cloudiness = GetNodeValue(xml_month, "Cloudiness")
				
			Next 
		Next xml_node
		
		
		' CaseName is not read here; the caller has already passed it to AddCase.
		CaseVar.CreatedBy = GetNodeValue(CaseNode, "CreatedBy")
		CaseVar.CaseDate = GetNodeValue(CaseNode, "Date")
		
		
		
		CaseVar.sngCalcMode = GetNodeValue(CaseNode, "sngCalcMode")
		
		
		CaseVar.PDALength = GetNodeValue(CaseNode, "PDALength")
		CaseVar.PDADepth = GetNodeValue(CaseNode, "PDADepth")
		CaseVar.PDAHeight = GetNodeValue(CaseNode, "PDAHeight")
		CaseVar.PDAOrientation(0) = GetNodeValue(CaseNode, "PDAOrientation")
		CaseVar.GroundReflectance = GetNodeValue(CaseNode, "GroundReflectance")
		CaseVar.intTurbClass = GetNodeValue(CaseNode, "Turbidity")
		CaseVar.sngIAMWARM = GetNodeValue(CaseNode, "sngIAMWARM")
		CaseVar.sngClimateChange = GetNodeValue(CaseNode, "sngClimateChange")
		
		
		
        For i = 0 To 5
            xml_surface = CaseNode.SelectSingleNode("Surface" & i)

            CaseVar.sngIAMEXT(i) = GetNodeValue(xml_surface, "sngIAMEXT")

            ' NLAY_in(i) must be restored before the layer loop below, because it sets how many
            ' Layer elements are read.
            CaseVar.NLAY_in(i) = GetNodeValue(xml_surface, "NLAY_in")

            CaseVar.sngAWall(i) = GetNodeValue(xml_surface, "sngAWall")
            CaseVar.sngUValue(i) = GetNodeValue(xml_surface, "sngUValue")
            CaseVar.sngYValue(i) = GetNodeValue(xml_surface, "sngYValue")
            CaseVar.sngLagY(i) = GetNodeValue(xml_surface, "sngLagY")
            CaseVar.sngDFact(i) = GetNodeValue(xml_surface, "sngDFact")
            CaseVar.sngLagDFact(i) = GetNodeValue(xml_surface, "sngLagDFact")
            CaseVar.sngSF(i) = GetNodeValue(xml_surface, "sngSF")
            CaseVar.sngSFLag(i) = GetNodeValue(xml_surface, "sngSFLag")
            CaseVar.sngArealHeatCap(i) = GetNodeValue(xml_surface, "sngArealHeatCap")

            CaseVar.sngKVAL(i) = GetNodeValue(xml_surface, "sngKVAL")
            CaseVar.sngSWAbsorb(i) = GetNodeValue(xml_surface, "sngSWAbsorb")

            CaseVar.intSurfaceConstruction(i) = GetNodeValue(xml_surface, "intSurfaceConstruction")

            ' Same numbering as WriteCase: a count from 1 to NLAY_in(i) maps onto Layer0 and
            ' upward and onto zero-based array slots.
            For j = 1 To CaseVar.NLAY_in(i)

                xml_node = xml_surface.SelectSingleNode("Layer" & j - 1)

                CaseVar.intWallMaterialID(i, j - 1) = GetNodeValue(xml_node, "intWallMaterialID")
                CaseVar.sngThickness(i, j - 1) = GetNodeValue(xml_node, "sngThickness")

            Next
            CaseVar.boolContainsWindow(i) = GetNodeValue(xml_surface, "boolContainsWindow")
            CaseVar.sngWindowArea(i) = GetNodeValue(xml_surface, "sngWindowArea")
            CaseVar.sngWindowLength(i) = GetNodeValue(xml_surface, "sngWindowLength")
            CaseVar.sngWindowHeight(i) = GetNodeValue(xml_surface, "sngWindowHeight")
            CaseVar.intWindowMult(i) = GetNodeValue(xml_surface, "intWindowMult")
            CaseVar.sngSFGlass(i) = GetNodeValue(xml_surface, "sngSFGlass")
            CaseVar.sngSFDelGl(i) = GetNodeValue(xml_surface, "sngSFDelGl")
            CaseVar.intGlazingType(i) = GetNodeValue(xml_surface, "intGlazingType")
            CaseVar.sngGlazingUValue(i) = GetNodeValue(xml_surface, "sngGlazingUValue")
            CaseVar.snggValue(i) = GetNodeValue(xml_surface, "snggValue")

            CaseVar.intGLASS_NLAY(i) = GetNodeValue(xml_surface, "intGLASS_NLAY")

            ' These must use the same first-index mapping of sngPDA_SHD as WriteCase (0 to 5, 7,
            ' 8), or values land in the wrong shading slot.
            CaseVar.sngPDA_SHD(0, 0, i) = GetNodeValue(xml_surface, "sngleftfindepth")
            CaseVar.sngPDA_SHD(1, 0, i) = GetNodeValue(xml_surface, "sngleftfindist")
            CaseVar.sngPDA_SHD(2, 0, i) = GetNodeValue(xml_surface, "sngrightfindepth")
            CaseVar.sngPDA_SHD(3, 0, i) = GetNodeValue(xml_surface, "sngrightfindist")
            CaseVar.sngPDA_SHD(4, 0, i) = GetNodeValue(xml_surface, "sngoverhangdepth")
            CaseVar.sngPDA_SHD(5, 0, i) = GetNodeValue(xml_surface, "sngoverhangdist")
            CaseVar.sngPDA_SHD(7, 0, i) = GetNodeValue(xml_surface, "sngsilldepth")
            CaseVar.sngPDA_SHD(8, 0, i) = GetNodeValue(xml_surface, "sngsilldist")


            CaseVar.intBlindType(i) = GetNodeValue(xml_surface, "intBlindType")
            CaseVar.sngIAMEXTBlind(i) = GetNodeValue(xml_surface, "sngIAMEXTBlind")
            CaseVar.sngBlindWidth(i) = GetNodeValue(xml_surface, "sngBlindWidth")
            CaseVar.sngBlindSpacing(i) = GetNodeValue(xml_surface, "sngBlindSpacing")
            CaseVar.sngBlindAngle(i) = GetNodeValue(xml_surface, "sngBlindAngle")
        Next

        CaseVar.intBlindLevel = GetNodeValue(CaseNode, "intBlindLevel")
        CaseVar.sngBlindLevel = GetNodeValue(CaseNode, "sngBlindLevel")

        For j = 0 To 2
            xml_GainType = CaseNode.SelectSingleNode("GainType" & j)
            CaseVar.intGain(j) = GetNodeValue(xml_GainType, "intGain")
            CaseVar.intGainsOn(j) = GetNodeValue(xml_GainType, "intGainsOn")
            CaseVar.intGainsOff(j) = GetNodeValue(xml_GainType, "intGainsOff")
            CaseVar.sngGainPower(j) = GetNodeValue(xml_GainType, "sngGainPower")
        Next

        CaseVar.sngMetabolism = GetNodeValue(CaseNode, "sngMetabolism")
        CaseVar.sngPcgRad = GetNodeValue(CaseNode, "sngPcgRad")
        CaseVar.sngPlantSetPoint = GetNodeValue(CaseNode, "sngPlantSetPoint")

        CaseVar.intPlantOn = GetNodeValue(CaseNode, "intPlantOn")
        CaseVar.intPlantOff = GetNodeValue(CaseNode, "intPlantOff")
        CaseVar.intPlantType = GetNodeValue(CaseNode, "intPlantType")
        CaseVar.sngPlantPcgRad = GetNodeValue(CaseNode, "sngPlantPcgRad")


        For i = 0 To 23
            ' Reads the i-th child of CAGain by position, whatever its name, so the element needs
            ' at least 24 children in hour order. If CAGain is missing, the line throws.
            CaseVar.sngCAGain(i) = CaseNode.SelectSingleNode("CAGain").ChildNodes.Item(i).InnerText
        Next

        CaseVar.intTightness = GetNodeValue(CaseNode, "intTightness")

        CaseVar.sngInfiltration = GetNodeValue(CaseNode, "sngInfiltration")
        CaseVar.sngFreshAir = GetNodeValue(CaseNode, "sngFreshAir")
        CaseVar.intVent = GetNodeValue(CaseNode, "intVent")
        CaseVar.sngMaxVentRate = GetNodeValue(CaseNode, "sngMaxVentRate")
        CaseVar.intVentOn = GetNodeValue(CaseNode, "intVentOn")
        CaseVar.intVentOff = GetNodeValue(CaseNode, "intVentOff")

        For i = 0 To 23
            ' The same positional reading as CAGain, applied to VentRate.
            CaseVar.sngVentRate(i) = CaseNode.SelectSingleNode("VentRate").ChildNodes.Item(i).InnerText
        Next


        For i = 0 To 23
            ' The same positional reading, applied to TAO and then TAIR.
            CaseVar.myTEXTout(i) = CaseNode.SelectSingleNode("TAO").ChildNodes.Item(i).InnerText
        Next
        For i = 0 To 23
            CaseVar.myTAIRSSWout(i) = CaseNode.SelectSingleNode("TAIR").ChildNodes.Item(i).InnerText
        Next

        constr_data_nodes = CaseNode.SelectNodes("ConstructionData")

        ' Starting one below intNoDefaultConstructions puts the first saved construction right
        ' after the defaults; with 5 defaults, the entries go to indices 5, 6 and on.
        j = intNoDefaultConstructions - 1
        For Each xml_construction In constr_data_nodes
            j = j + 1

            ' ReDim Preserve grows the array by one slot for each element while keeping the
            ' default constructions and the earlier loaded entries.
            ReDim Preserve CaseVar.Constructions(j)

            ' Each slot gets its own new ElementData, which is then filled field by field.
            CaseVar.Constructions(j) = New ElementData

            CaseVar.Constructions(j).Name = GetNodeValue(xml_construction, "Name")
            CaseVar.Constructions(j).IsInternal = GetNodeValue(xml_construction, "IsInternal")
            CaseVar.Constructions(j).IsWall = GetNodeValue(xml_construction, "IsWall")
            CaseVar.Constructions(j).IsUYConstruction = GetNodeValue(xml_construction, "IsUYConstruction")
            CaseVar.Constructions(j).UConstruction = GetNodeValue(xml_construction, "UConstruction")
            CaseVar.Constructions(j).YConstruction = GetNodeValue(xml_construction, "YConstruction")
            ' A UY construction gets a fixed 3 layers in NumLayers(0) and 2 in NumLayers(1),
            ' whatever count was saved. Otherwise both entries take the saved NumLayers.
            If CaseVar.Constructions(j).IsUYConstruction = True Then
                CaseVar.Constructions(j).NumLayers(0) = 3
                CaseVar.Constructions(j).NumLayers(1) = 2
            Else
                CaseVar.Constructions(j).NumLayers(0) = GetNodeValue(xml_construction, "NumLayers")
                CaseVar.Constructions(j).NumLayers(1) = CaseVar.Constructions(j).NumLayers(0)
            End If


            ' Reads NumLayers(0) Layer elements; a missing Layer element makes a_node Nothing and
            ' the reads below throw.
            For i = 0 To CaseVar.Constructions(j).NumLayers(0) - 1
                a_node = xml_construction.SelectSingleNode("Layer" & i)

                CaseVar.Constructions(j).ConstrElemID(i) = GetNodeValue(a_node, "ConstElemID")
                CaseVar.Constructions(j).Thickness(i, 0, 0) = GetNodeValue(a_node, "ThicknessWallInt")
                CaseVar.Constructions(j).Thickness(i, 1, 0) = GetNodeValue(a_node, "ThicknessCeilInt")

                CaseVar.Constructions(j).Thickness(i, 0, 1) = GetNodeValue(a_node, "ThicknessWallExt")
                CaseVar.Constructions(j).Thickness(i, 1, 1) = GetNodeValue(a_node, "ThicknessCeilExt")

            Next i

        Next xml_construction

    End Sub
End Module

Public Class DatabaseTests

    ' The shipped database, copied to the output folder beside PDA.exe as the program finds it.
    Private Shared Function LoadShippedMaterials() As MaterialsFile
        Dim db As New MaterialsFile
        db.LoadFile(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Databases", "FORTRANPDAmaterials.xml"))
        Return db
    End Function

    <Fact>
    Public Sub ShippedMaterials_LoadWith57Fabrics()
        Assert.Equal(57, LoadShippedMaterials().NumOfFabrics())
    End Sub

    <Fact>
    Public Sub ShippedMaterials_HoldTheMaterialsThatModGlobalsNamesAtTheirIDs()
        Dim db = LoadShippedMaterials()
        ' IDs as modGlobals names them (intAircrete460 = 0 ... intCavityFoil = 56).
        Dim named As New Dictionary(Of Integer, String) From {
            {0, "Aircrete block, 460 kg/m3"}, {1, "Aircrete block, 600 kg/m3"},
            {2, "Concrete block, dense aggregate"}, {3, "Concrete block, lightweight aggregate"},
            {8, "Concrete, cast in situ"}, {10, "Carpet with underlay"}, {11, "Ceramic floor tiles"},
            {13, "Sand and cement screed"}, {19, "Expanded polystyrene (EPS) board"},
            {21, "Extruded polystyrene (XPS) board"}, {26, "Mineral wool batt"}, {27, "Phenolic foam board"},
            {28, "Polyisocyanurate (PIR) board"}, {30, "Brick, outer leaf (exposed)"},
            {31, "Brick, inner leaf (protected)"}, {37, "Steel, structural"}, {45, "Timber studwork, softwood"},
            {46, "External render, cement and sand"}, {47, "Gypsum plaster, dense"},
            {48, "Gypsum plaster, lightweight"}, {49, "Plasterboard"}, {50, "Chipboard (particleboard)"},
            {53, "Plywood"}, {55, "Air cavity, unventilated, unlined"}, {56, "Air cavity, unventilated, foil-lined"}}
        For Each pair In named
            Assert.Equal(pair.Value, db.Fabrics(pair.Key).Description)
        Next
    End Sub

End Class

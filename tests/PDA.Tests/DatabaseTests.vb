''' <summary>
''' Checks the materials database file that ships with the program. One test counts its fabrics. The
''' other confirms that each material index constant from modGlobals points at the expected
''' description. Each test loads its own MaterialsFile through the shared helper, so no state passes
''' between tests.
''' </summary>
Public Class DatabaseTests

    ' The shipped database, copied to the output folder beside PDA.exe as the program finds it.
    Private Shared Function LoadShippedMaterials() As MaterialsFile
        Dim db As New MaterialsFile
        ' The Boolean returned by LoadFile is discarded, so a bad load shows up only when a later
        ' assertion fails.
        db.LoadFile(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Databases", "FORTRANPDAmaterials.xml"))
        Return db
    End Function

    <Fact>
    Public Sub ShippedMaterials_LoadWith57Fabrics()
        ' The count is exact, so adding or removing any material in the shipped file breaks this
        ' test.
        Assert.Equal(57, LoadShippedMaterials().NumOfFabrics())
    End Sub

    <Fact>
    Public Sub ShippedMaterials_HoldTheMaterialsThatModGlobalsNamesAtTheirIDs()
        Dim db = LoadShippedMaterials()
        ' modGlobals' constants are the positions of the materials they name.
        Dim named As New Dictionary(Of Integer, String) From {
            {intAircrete460, "Aircrete block, 460 kg/m3"}, {intAircrete600, "Aircrete block, 600 kg/m3"},
            {intConcrete, "Concrete block, dense aggregate"}, {intConcreteLightAgg, "Concrete block, lightweight aggregate"},
            {intConcreteInSitu, "Concrete, cast in situ"}, {intCarpet, "Carpet with underlay"}, {intTiles, "Ceramic floor tiles"},
            {intScreed, "Sand and cement screed"}, {intExpPolystyrene, "Expanded polystyrene (EPS) board"},
            {intExtPolystyrene, "Extruded polystyrene (XPS) board"}, {intMineralWool, "Mineral wool batt"}, {intPhenolic, "Phenolic foam board"},
            {intPIRBoard, "Polyisocyanurate (PIR) board"}, {intBrickExp, "Brick, outer leaf (exposed)"},
            {intBrickProt, "Brick, inner leaf (protected)"}, {intStructuralSteel, "Steel, structural"}, {intTimberStud, "Timber studwork, softwood"},
            {intExtRender, "External render, cement and sand"}, {intPlaster, "Gypsum plaster, dense"},
            {intPlasterLight, "Gypsum plaster, lightweight"}, {intPlasterboard, "Plasterboard"}, {intChipboard, "Chipboard (particleboard)"},
            {intPlywood, "Plywood"}, {intCavityUnlined, "Air cavity, unventilated, unlined"}, {intCavityFoil, "Air cavity, unventilated, foil-lined"}}
        ' Descriptions must match exactly, including case and punctuation. The dictionary keys
        ' must be distinct, because the From initializer calls Add, which throws on a repeated
        ' key.
        For Each pair In named
            Assert.Equal(pair.Value, db.Fabrics(pair.Key).Description)
        Next
    End Sub

End Class

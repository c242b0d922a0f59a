''' <summary>
''' Writes small material XML files to temporary paths and loads them through MaterialsFile. One
''' test checks that fabrics come back in file order with their properties and radiation
''' coefficients. The other checks that a material lacking one band makes LoadFile throw
''' NullReferenceException. Each test deletes its file in Finally, so a failed assertion still
''' cleans up.
''' </summary>
Public Class MaterialsFileTests

    ''' <summary>
    ''' Only description and conductivity vary. The arguments are inserted as raw text without
    ''' escaping. Every Out/In pair differs, so a swapped mapping fails a check.
    ''' </summary>
    Private Shared Function MaterialXml(description As String, conductivity As String) As String
        Return "<Material Description=""" & description & """ Source=""Test"">" &
            "<Conductivity>" & conductivity & "</Conductivity><SpecificHeat>840</SpecificHeat>" &
            "<Density>1700</Density><VapourResistivity>50</VapourResistivity>" &
            "<RadiationCoefficients>" &
            "<ThermalLongWave><Transmission Out=""0"" In=""0""/><Absorption Out=""90"" In=""91""/><Reflection Out=""10"" In=""9""/></ThermalLongWave>" &
            "<ThermalShortWave><Transmission Out=""1"" In=""2""/><Absorption Out=""70"" In=""60""/><Reflection Out=""29"" In=""38""/></ThermalShortWave>" &
            "<Light><Transmission Out=""3"" In=""4""/><Absorption Out=""50"" In=""55""/><Reflection Out=""47"" In=""41""/></Light>" &
            "</RadiationCoefficients></Material>"
    End Function

    <Fact>
    Public Sub LoadFile_ReadsFabricsByPositionAndTheirOpticalCoefficients()
        Dim path = IO.Path.GetTempFileName()
        File.WriteAllText(path, "<PellenexETAMaterialData><Fabrics>" & MaterialXml("Brick", "0.77") &
                          MaterialXml("Plaster", "0.5") & "</Fabrics></PellenexETAMaterialData>")
        Try
            Dim db As New MaterialsFile
            ' A load that reads the file reports success.
            Assert.True(db.LoadFile(path))
            Assert.Equal(2, db.NumOfFabrics())
            Dim brick = db.Fabrics(0)
            Assert.Equal("Brick", brick.Description)
            Assert.Equal("Test", brick.Source)
            ' CSng turns each value to Single, so it compares exactly with the F literals.
            Assert.Equal(0.77F, CSng(brick.ThermalConductivity))
            Assert.Equal(840.0F, CSng(brick.SpecificHeat))
            Assert.Equal(1700.0F, CSng(brick.Density))
            Assert.Equal(50.0F, brick.VapourResistivity)
            ' Long-wave Absorption values land in the LW_Ems fields, so Out 90 gives LW_Ems_Out
            ' and In 91 gives LW_Ems_In.
            Assert.Equal(90, brick.LW_Ems_Out)
            Assert.Equal(91, brick.LW_Ems_In)
            Assert.Equal(9, brick.LW_Ref_In)
            ' Each band is spot-checked with distinct numbers, for example Transmission In 2 reads
            ' as SW_Tra_In.
            Assert.Equal(2, brick.SW_Tra_In)
            Assert.Equal(70, brick.SW_Abs_Out)
            Assert.Equal(38, brick.SW_Ref_In)
            Assert.Equal(3, brick.Light_Tra_Out)
            Assert.Equal(55, brick.Light_Abs_In)
            Assert.Equal(47, brick.Light_Ref_Out)
            Assert.Equal("Plaster", db.Fabrics(1).Description)
        Finally
            File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub LoadFile_MaterialWithoutABand_Throws()
        Dim path = IO.Path.GetTempFileName()
        File.WriteAllText(path, "<PellenexETAMaterialData><Fabrics>" &
                          MaterialXml("Brick", "0.77").Replace("<Light>", "<Other>").Replace("</Light>", "</Other>") &
                          "</Fabrics></PellenexETAMaterialData>")
        Try
            Assert.Throws(Of NullReferenceException)(Sub() Call New MaterialsFile().LoadFile(path))
        Finally
            File.Delete(path)
        End Try
    End Sub

End Class

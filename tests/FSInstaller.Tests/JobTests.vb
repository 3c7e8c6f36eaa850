Public Class JobTests

    <Fact>
    Public Sub Open_LaysOutTheAddonsOptions()
        Using h As New Harness(False)
            File.WriteAllLines(Path.Combine(h.Archive, "config.dat"), {"AIRPORT=CTST", "VERSION=2.1", "ADDON_NAME=Test Field",
                "SCENERY_1=<X> Harbour Lights|Harbour", "CUSTOM_AI_1=Ferries|Ferries", "UNKNOWN=ignored"})
            Dim f = h.Open()
            Assert.Equal("Test Field 2.1", f.Text)
            Assert.Equal("Harbour Lights", f.chkOptionalScenery_1.Text)
            Assert.True(f.chkOptionalScenery_1.Visible)
            Assert.False(f.chkOptionalScenery_2.Visible)
            Assert.False(f.chkStaticAC_1.Visible)
            Assert.False(f.gbLights.Visible)
            Assert.True(f.chkCustomAI_1.Visible)
            Assert.Equal("Test Field", f.tbSL_Name.Text)
            f.rbPv1.PerformClick()
            Assert.Equal({"The Installer was unable to find P3Dv1."}, h.Prompts)
        End Using
    End Sub

End Class

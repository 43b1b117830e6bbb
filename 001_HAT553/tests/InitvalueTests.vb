Imports NorleNix.Common
Imports Xunit

Public Class InitvalueTests
    <Fact>
    Public Sub SetInitvalueBuildsSevenGroupsAndSwitchTypeFollowsController()
        InitValue(0) = "HAT553"
        SetInitvalue()
        Assert.Equal({"Config_2000", "Config_2200", "Config_2400", "Config_2600", "Config_3000", "Config_3200", "Config_3400"},
                     {BigConfig_2000.Name, BigConfig_2200.Name, BigConfig_2400.Name, BigConfig_2600.Name, BigConfig_3000.Name, BigConfig_3200.Name, BigConfig_3400.Name})
        Assert.Equal(2200, BigConfig_2200.Addr)
        Assert.Equal(13, BigConfig_2200.Count)
        ' Indexing ConfigValue with a Config_2000 enum member works because the enum values are
        ' word offsets within that group.
        Assert.Equal(220US, BigConfig_2000.ConfigValue(Mod_Enum_553.Config_2000.额定电压))
        Assert.Equal(0US, BigConfig_2200.ConfigValue(6))

        ' SetInitvalue rebuilds the groups on every call, so switching InitValue(0) and calling it
        ' again changes word 6 of the 2200 group from 0 to 2.
        InitValue(0) = "HAT552"
        SetInitvalue()
        Assert.Equal(2US, BigConfig_2200.ConfigValue(6))
    End Sub
End Class

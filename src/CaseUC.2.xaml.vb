Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl

#Region "BLIND HL-80 CONTROLS"

    ''' <summary>
    ''' Friend WithEvents lets other code in this assembly reach these controls, and lets handlers
    ''' in this partial class attach through Handles clauses. Assigning a new control to any of
    ''' these fields moves those handlers to it and detaches them from the old control.
    ''' </summary>
    Friend WithEvents rbBlindInternalExp As System.Windows.Controls.RadioButton
    Friend WithEvents rbBlindExternalExp As System.Windows.Controls.RadioButton
    Friend WithEvents stackBlindLevel As System.Windows.Controls.StackPanel
    Friend WithEvents lblBlindLevelExp As System.Windows.Controls.TextBlock
    Friend WithEvents comboBlindLevel As System.Windows.Controls.ComboBox
    Friend WithEvents txtBlindLevelExp As System.Windows.Controls.TextBox
    Friend WithEvents scrollBlindLevelExp As System.Windows.Controls.Primitives.ScrollBar
    Friend WithEvents lblBlindLevelUnitExp As System.Windows.Controls.TextBlock
    Friend WithEvents txtBlindSpacer1 As System.Windows.Controls.TextBlock
    Friend WithEvents stackBlindAngle As System.Windows.Controls.StackPanel
    Friend WithEvents lblBlindAngleExp As System.Windows.Controls.TextBlock
    Friend WithEvents trackBlindAngleExp As System.Windows.Controls.Slider
    Friend WithEvents txtBlindAngleExp As System.Windows.Controls.TextBox
    Friend WithEvents lblBlindAngleUnitExp As System.Windows.Controls.TextBlock
    Friend WithEvents stackBlindAngleTicks As System.Windows.Controls.StackPanel
    Friend WithEvents txtBlindSpacer2 As System.Windows.Controls.TextBlock
    Friend WithEvents stackBlindWidth As System.Windows.Controls.StackPanel
    Friend WithEvents lblBlindWidthExp As System.Windows.Controls.TextBlock
    Friend WithEvents txtBlindWidthExp As System.Windows.Controls.TextBox
    Friend WithEvents scrollBlindWidthExp As System.Windows.Controls.Primitives.ScrollBar
    Friend WithEvents lblBlindWidthUnitExp As System.Windows.Controls.TextBlock
    Friend WithEvents txtBlindSpacer3 As System.Windows.Controls.TextBlock
    Friend WithEvents stackBlindSpacing As System.Windows.Controls.StackPanel
    Friend WithEvents lblBlindSpacingExp As System.Windows.Controls.TextBlock
    Friend WithEvents txtBlindSpacingExp As System.Windows.Controls.TextBox
    Friend WithEvents scrollBlindSpacingExp As System.Windows.Controls.Primitives.ScrollBar
    Friend WithEvents lblBlindSpacingUnitExp As System.Windows.Controls.TextBlock

#End Region

#Region "PCG HL-80 CONTROLS"

    Friend WithEvents ExpPlant As System.Windows.Controls.Expander
    ''' <summary>
    ''' This marker is declared as warn_tick_Parent, not warn_tick like the markers below, so code
    ''' that works on the markers by type has to treat it separately.
    ''' </summary>
    Friend WithEvents warn_ExpPlant As myCustomControl.warn_tick_Parent
    Friend WithEvents warn_PlantSetPoint As myCustomControl.warn_tick
    Friend WithEvents txtPlantSetPoint As System.Windows.Controls.TextBox
    Friend WithEvents scrollPlantSetPoint As System.Windows.Controls.Primitives.ScrollBar
    Friend WithEvents warn_PlantOnExp As myCustomControl.warn_tick
    Friend WithEvents trackPlantOnExp As System.Windows.Controls.Slider
    Friend WithEvents txtPlantOnExp As System.Windows.Controls.TextBox
    Friend WithEvents warn_PlantOffExp As myCustomControl.warn_tick
    Friend WithEvents trackPlantOffExp As System.Windows.Controls.Slider
    Friend WithEvents txtPlantOffExp As System.Windows.Controls.TextBox

#End Region

#Region "PCG HL-80 CONSTRUCTION CONTROLS"

    ''' <summary>
    ''' The construction controls sit in their own region, apart from the plant fields above, even
    ''' though they are declared in the same class.
    ''' </summary>
    Friend WithEvents tbTabHeaderConstructions As System.Windows.Controls.TextBlock
    Friend WithEvents cmdNewConstruction As System.Windows.Controls.Button
    Friend WithEvents rbLayerConstruction As System.Windows.Controls.RadioButton

#End Region

End Class

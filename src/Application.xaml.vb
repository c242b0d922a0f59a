Imports System.Windows

Partial Public Class Application
    Inherits System.Windows.Application

    ''' <summary>
    ''' The window shown is myfrmMDI, the one every screen reaches. ResetData loads the databases
    ''' and sets the CSV names. Closing that window ends the program, even while the About and
    ''' materials windows are only hidden.
    ''' </summary>
    Private Sub Application_Startup(ByVal sender As Object, ByVal e As StartupEventArgs) Handles Me.Startup
        ResetData()
        MainWindow = myfrmMDI
        myfrmMDI.Show()
    End Sub

End Class

Public Class BlindData
    Public BlindType As Integer
    Public SlatType As Integer
    ''' <summary>
    ''' -999 marks a value as unset. BlindType and SlatType have no such marker and start at 0.
    ''' </summary>
    Public SlatWidth As Single = -999
    Public SlatAngle As Single = -999
    Public SlatSpacing As Single = -999
    Public LW_Ems_Out As Integer = -999
    Public LW_Ems_In As Integer = -999
    Public SW_Ref_Out As Integer = -999
    Public SW_Ref_In As Integer = -999
    Public SW_Tra_Out As Integer = -999
    Public SW_Tra_In As Integer = -999

    ''' <summary>
    ''' Overwrites every field, including -999 markers, with CpyBlind's values. A Nothing argument
    ''' throws NullReferenceException.
    ''' </summary>
    Sub CopyFrom(ByVal CpyBlind As BlindData)
        BlindType = CpyBlind.BlindType
        SlatType = CpyBlind.SlatType
        SlatWidth = CpyBlind.SlatWidth
        SlatAngle = CpyBlind.SlatAngle
        SlatSpacing = CpyBlind.SlatSpacing
        LW_Ems_Out = CpyBlind.LW_Ems_Out
        LW_Ems_In = CpyBlind.LW_Ems_In
        SW_Ref_In = CpyBlind.SW_Ref_In
        SW_Ref_Out = CpyBlind.SW_Ref_Out
        SW_Tra_Out = CpyBlind.SW_Tra_Out
        SW_Tra_In = CpyBlind.SW_Tra_In
    End Sub

End Class

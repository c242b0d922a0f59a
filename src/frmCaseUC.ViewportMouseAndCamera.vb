' Handles mouse and menu actions on the case view. A left press stores the pointer position mapped
' onto a unit trackball, and the release repaints. A release that has barely moved is treated as a
' click and routed to the right-button hit test, which selects the clicked surface in
' comboSurfaceExp. Wheel zoom and rotation change camRadius or the camera position, then call
' setCamera to place the main and compass cameras along camDirn. The context menu and
' results-panel handlers toggle element settings and mark the plotted temperatures.
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Windows.Media
Imports System.Windows.Media.Media3D
Imports System.Xml.Serialization
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows

Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl

#Region "Event procedures for 3D display of sample"

    Private Sub mainViewport_MouseLeftButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        mdown = True
        mLastPos = getNormalisedPos(Mouse.GetPosition(mainViewport))
    End Sub

    ''' <summary>
    ''' Maps a viewport pixel to -1..1 on both axes, with the origin at the centre and y up, then
    ''' lifts it onto a unit sphere. In a 400x300 viewport, (200,150) gives (0,0,1), while the
    ''' corner (0,0) gives px=-1 and py=1, so lenSqr=-1 and z is set to 0.
    ''' </summary>
    Private Function getNormalisedPos(ByVal pos As Point) As Vector3D
        Dim px As Double = pos.X / (mainViewport.ActualWidth / 2)
        Dim py As Double = pos.Y / (mainViewport.ActualHeight / 2)
        px = px - 1 ' origin at center
        py = 1 - py ' y increases up
        Dim lenSqr As Double = 1.0 - px * px - py * py
        Dim pz As Double
        If lenSqr > 0 Then pz = Sqrt(lenSqr) Else pz = 0
        Return New Vector3D(px, py, pz)
    End Function

    Private Sub mainViewport_MouseLeftButtonUp(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        mdown = False
        pic3DView_Paint()
        Dim delta As New Vector3D()
        Dim mpos As Vector3D = getNormalisedPos(Mouse.GetPosition(mainViewport))
        ' mLastPos comes from the left-button press, so delta measures the whole drag.
        delta = mpos - mLastPos ' does not need to be normalised
        ' A movement under 0.01 in normalised units counts as a click and hit-tests at the release
        ' point.
        If delta.Length < 0.01 Then
            mainViewport_MouseRightButtonDown(sender, e)
        End If
        mLastPos = mpos
    End Sub

    ''' <summary>
    ''' Builds the axis-angle rotation matrix for theta radians. The entries form a pure rotation
    ''' only when rotateAxis has unit length.
    ''' </summary>
    Private Function getRotationMatrix(ByRef rotateAxis As Vector3D, ByVal theta As Double) As Matrix3D
        Dim m As New Matrix3D()
        Dim ux As Double = rotateAxis.X
        Dim uy As Double = rotateAxis.Y
        Dim uz As Double = rotateAxis.Z
        Dim costheta As Double = Cos(theta)
        Dim sintheta As Double = Sin(theta)

        m.M11 = ux * ux + (1 - ux * ux) * costheta
        m.M12 = ux * uy * (1 - costheta) - uz * sintheta
        m.M13 = ux * uz * (1 - costheta) + uy * sintheta
        m.M21 = ux * uy * (1 - costheta) + uz * sintheta
        m.M22 = uy * uy + (1 - uy * uy) * costheta
        m.M23 = uy * uz * (1 - costheta) - ux * sintheta
        m.M31 = ux * uz * (1 - costheta) - uy * sintheta
        m.M32 = uy * uz * (1 - costheta) + ux * sintheta
        m.M33 = uz * uz + (1 - uz * uz) * costheta

        Return m
    End Function

    ''' <summary>
    ''' Any change in length that m introduces is discarded, because setCamera renormalises camDirn
    ''' and rescales it to camRadius.
    ''' </summary>
    Private Sub rotateCamera(ByVal m As Matrix3D)
        myPCamera.Position = myPCamera.Position * m
        ' Points the camera back at the origin.
        camDirn = New Point3D(-myPCamera.Position.X, -myPCamera.Position.Y, -myPCamera.Position.Z)
        txtDirnX.Text = camDirn.X
        txtDirnY.Text = camDirn.Y
        txtDirnZ.Text = camDirn.Z
        setCamera()
    End Sub

    Private Sub setCamera()
        ' Normalising first keeps each camera exactly its radius from the origin. For example,
        ' camDirn (0,0,-2) becomes (0,0,-1), and with camRadius 10 the position becomes (0,0,10).
        camDirn.Normalize()
        myPCamera.Position = -camRadius * camDirn
        CompassCamera.Position = -compasscamRadius * camDirn
        myPCamera.LookDirection = camDirn
        CompassCamera.LookDirection = camDirn
    End Sub

    Private Sub mainViewport_MouseWheel(ByVal sender As Object, ByVal e As MouseWheelEventArgs)
        mainViewport_zoom(e.Delta)
    End Sub

    Private Sub mainViewport_zoom(ByVal zoomAmount As Single)
        ' The zoom limit is four times the largest of the three dimensions, so 5 gives an outer
        ' limit of 20.
        maxDim = Math.Max(myPDADepth, myPDAHeight)
        maxDim = Math.Max(maxDim, myPDALength)

        ' A wheel delta of 120 moves the camera in by 0.48, and a negative delta moves it out.
        camRadius = camRadius - (zoomAmount / 250)
        ' A step that would go below zero or past the limit is undone, so the radius stays where
        ' it was.
        If (camRadius < 0) Or (camRadius > (maxDim * 4)) Then
            camRadius = camRadius + (zoomAmount / 250)
        End If
        setCamera()

        Dim newpos As Point3D
        newpos = New Point3D(0, 0, 0)
        ' Keeps AWPerspectiveCamera's direction but rescales its distance from the origin to the
        ' new camRadius.
        With AWPerspectiveCamera
            newpos.X = camRadius * .Position.X / System.Math.Sqrt(System.Math.Pow(.Position.X, 2) + System.Math.Pow(.Position.Y, 2) + System.Math.Pow(.Position.Z, 2))
            newpos.Y = camRadius * .Position.Y / System.Math.Sqrt(System.Math.Pow(.Position.X, 2) + System.Math.Pow(.Position.Y, 2) + System.Math.Pow(.Position.Z, 2))
            newpos.Z = camRadius * .Position.Z / System.Math.Sqrt(System.Math.Pow(.Position.X, 2) + System.Math.Pow(.Position.Y, 2) + System.Math.Pow(.Position.Z, 2))
            .Position = newpos
        End With
    End Sub

    Private Sub mainViewport_MouseRightButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        hittesting = True
        Try
            ' The result is cast to a mesh hit. If the hit is not on a mesh, the cast throws and
            ' the outer Catch ignores it.
            Dim result As System.Windows.Media.Media3D.RayMeshGeometry3DHitTestResult = VisualTreeHelper.HitTest(mainViewport, e.GetPosition(mainViewport))
            If Not (result Is Nothing) Then
                Try
                    ' If the mesh has no entry in meshes, the lookup throws and the selection is
                    ' left unchanged.
                    comboSurfaceExp.SelectedIndex = meshes(result.MeshHit)
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try

        ' hittesting is true only while the test runs.
        hittesting = False
    End Sub

#End Region

    'put the element into enclosure
    Private Sub MakeExt_Int(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Swaps the radio pair. When the element moves to internal, the window is also cleared
        ' through the Unchecked handler.
        If rbExternalExp.IsChecked Then
            rbExternalExp.IsChecked = False
            rbInternalExp.IsChecked = True
            cbContainsWindowExp_Unchecked(sender, e)
        Else
            rbExternalExp.IsChecked = True
            rbInternalExp.IsChecked = False
        End If
        ' Both Checked handlers run directly, whichever button ended up set.
        rbInternalExp_Checked(sender, e)
        rbExternalExp_Checked(sender, e)
    End Sub

    'Insert window into element
    Private Sub InsertWindow(ByVal sender As Object, ByVal e As RoutedEventArgs)
        cbContainsWindowExp.IsChecked = True
        ' Finds the edit-window item by name and enables it now that a window exists.
        myContextMenu.Items.Item(myContextMenu.Items.IndexOf(FindName("miEditWindow"))).isEnabled = True
    End Sub

    'Remove window from element
    Private Sub RemoveWindow(ByVal sender As Object, ByVal e As RoutedEventArgs)
        cbContainsWindowExp.IsChecked = False
        ' Setting IsChecked alone is followed by an explicit call to the Unchecked handler so that
        ' its clean-up runs here.
        cbContainsWindowExp_Unchecked(sender, e)
    End Sub

    Private Sub pnlPDAResults_MouseLeftButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs)

        Dim n2 As Integer
        Dim n3 As Integer

        Dim dValues(,) As Double ' Transient time series data

        'Plot entire time series to date
        'Set time series axes size
        'number of points
        If Cases(Caseid).sngCalcMode = 1 Then 'steady state calc
            ' Steady-state mode plots a single series of 24 values.
            ReDim dValues(23, 0)
            For n2 = 0 To 23 'num ts plot variables
                'put variable data in place
                dValues(n2, 0) = TAIRSSWout(n2) 'steady state air temp
            Next
        Else 'transient calc
            ' Transient mode plots two 24-value series: the element temperature, then the air
            ' temperature.
            ReDim dValues(23, 1)
            For n2 = 0 To 23 'num ts plot variables
                dValues(n2, 0) = TEXTout(n2) 'transient element temperature
                dValues(n2, 1) = TAIRSSWout(n2) 'steady state air temp
            Next
        End If

        pnlPDAResults_Paint()

        ' Both series share the axis range minTemp to maxTemp. The panel is repainted first, and
        ' the markers are then drawn over it.
        Dim dMin(1) As Double, dMax(1) As Double
        For n3 = 0 To 1
            dMin(n3) = minTemp
            dMax(n3) = maxTemp
        Next n3
        premarkpoint(pnlPDAResults, PlotOriginXPos, PlotOriginYPos, PlotWidth, PlotHeight, dMin, dMax, dValues)

    End Sub

End Class

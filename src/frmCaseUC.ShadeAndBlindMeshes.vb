' Builds the 3D geometry for the shading devices and blinds on a wall panel whose corners are p0,
' p1, p2, p3, and for a pair of marker rectangles on either side of a panel. Both builders work in
' the same local frame: unit edge directions along p0→p1 and p0→p3, and a normal from calcnormal
' scaled by the shared wallthick. Both spread w_mult equal openings along the p0→p1 edge with
' equal gaps and centre them along the p0→p3 edge. Each builder puts its quads through drawRect
' into one MeshGeometry3D, adds it to the cube group, and records it in meshes under the shade or
' blind id.
Option Strict Off
Option Explicit On
Imports System.Windows.Media
Imports System.Windows.Media.Media3D
Imports System.Windows.Controls

Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Builds one gray mesh of up to four projecting plates around each opening. shd(k, 0, shadeID)
    ''' supplies the projection depths at k = 0, 2, 4 and 7, and the sideways offsets at k = 1, 3, 5
    ''' and 8. A plate is drawn only when its depth is positive.
    ''' </summary>
    Private Sub drawShade(ByRef cube As Model3DGroup, ByVal p0 As Point3D, ByVal p1 As Point3D, ByVal p2 As Point3D, ByVal p3 As Point3D, ByVal w_length As Double, ByVal w_height As Double, ByVal shd(,,) As Single, ByVal w_mult As Integer, ByVal shadeID As Integer)

        Dim area As Double
        ' When width times height is zero or negative, nothing is built, added to cube, or
        ' recorded in meshes.
        area = w_height * w_length

        If area > 0 Then
            Dim mesh1 As New MeshGeometry3D
            Dim object1 As New GeometryModel3D
            Dim Brush1 As New System.Windows.Media.SolidColorBrush
            Brush1.Color = Colors.Gray
            Brush1.Opacity = 1
            Dim material1 As New DiffuseMaterial(Brush1)

            ' The same brush is used as the back material, so the plates render from both sides.
            Dim material2 As New DiffuseMaterial(Brush1)

            ' normal2 stays a unit normal for scaling by the shd depths, while normal1 becomes one
            ' wall thickness long. The plates' inner edges sit at normal1 / 2 and their outer
            ' edges at normal1 plus the depth.
            Dim normal1 As Vector3D = calcnormal(p0, p1, p2)
            normal1.Normalize()
            Dim normal2 As Vector3D = normal1

            normal1 = normal1 * wallthick

            Dim vtp1 As Vector3D
            vtp1 = New Vector3D(0, 0, 0)
            Dim vtp2 As Vector3D
            vtp2 = New Vector3D(0, 0, 0)
            ' The panel extents are taken before normalising, so l_length and l_height are real
            ' lengths and vtp1 and vtp2 are unit directions.
            vtp1 = p1 - p0
            vtp2 = p3 - p0
            Dim l_length As Double
            Dim l_height As Double
            l_length = vtp1.Length
            l_height = vtp2.Length
            vtp1.Normalize()
            vtp2.Normalize()

            Dim shd_d As Double

            Dim shd_w As Double
            Dim shd_h As Double
            shd_w = w_length
            shd_h = w_height

            Dim i As Integer

            'Construct Shades
            Dim tp1 As Vector3D
            tp1 = New Vector3D(0, 0, 0)
            Dim tp2 As Vector3D
            tp2 = New Vector3D(0, 0, 0)
            ' tp1 is the outward depth of the plate along the p0→p3 sides of the openings. tp2 is
            ' its in-plane sideways shift, perpendicular to the p0→p3 direction and sized by
            ' shd(1). tp2 stays zero when the plate is absent, so it cannot move the other plates'
            ' ends.
            tp1 = normal2 * shd(0, 0, shadeID)
            If shd(0, 0, shadeID) > 0 Then
                tp2 = Vector3D.CrossProduct(normal2, vtp2 / vtp2.Length) * shd(1, 0, shadeID)
            Else : tp2 = New Vector3D(0, 0, 0)
            End If

            Dim tp3 As Vector3D
            tp3 = New Vector3D(0, 0, 0)
            Dim tp4 As Vector3D
            tp4 = New Vector3D(0, 0, 0)
            ' The mirrored plate on the p1 side uses the opposite cross-product order, so its
            ' shift by shd(3) points the other way along the panel.
            tp3 = normal2 * shd(2, 0, shadeID)
            If shd(2, 0, shadeID) > 0 Then
                tp4 = Vector3D.CrossProduct(vtp2 / vtp2.Length, normal2) * shd(3, 0, shadeID)
            Else : tp4 = New Vector3D(0, 0, 0)
            End If

            Dim tp5 As Vector3D
            tp5 = New Vector3D(0, 0, 0)
            Dim tp6 As Vector3D
            tp6 = New Vector3D(0, 0, 0)
            ' The plate along the p0-side edge of each opening. Its in-plane shift tp6, sized by
            ' shd(5), is perpendicular to the p0→p1 direction.
            tp5 = normal2 * shd(4, 0, shadeID)
            If shd(4, 0, shadeID) > 0 Then
                tp6 = Vector3D.CrossProduct(vtp1 / vtp1.Length, normal2) * shd(5, 0, shadeID)
            Else : tp6 = New Vector3D(0, 0, 0)
            End If

            Dim tp7 As Vector3D
            tp7 = New Vector3D(0, 0, 0)
            Dim tp8 As Vector3D
            tp8 = New Vector3D(0, 0, 0)
            ' The plate along the p3-side edge. Its cross product is reversed from tp6, so shd(8)
            ' shifts it the opposite way.
            tp7 = normal2 * shd(7, 0, shadeID)
            If shd(7, 0, shadeID) > 0 Then
                tp8 = Vector3D.CrossProduct(normal2, vtp1 / vtp1.Length) * shd(8, 0, shadeID)
            Else : tp8 = New Vector3D(0, 0, 0)
            End If

            ' vtp2 now reaches from the p0 edge to the near edge of the opening, which centres the
            ' opening in height. For example, a panel 3 high with a window 1.2 high gives an
            ' offset of 0.9, and the same amount is subtracted from p3.
            vtp2 = vtp2 * ((l_height - shd_h) / 2)

            'if more than 1 hole
            For i = 1 To w_mult
                ' shd_d is the equal gap before, between and after the openings. For example,
                ' l_length 10, w_mult 2 and shd_w 3 give 4 / 3, so the openings start at about
                ' 1.33 and 5.67. If w_mult is below 1, the loop is skipped and an empty mesh is
                ' still added.
                shd_d = (l_length - (w_mult * shd_w)) / (w_mult + 1)
                If shd(0, 0, shadeID) > 0 Then
                    ' Each corner adds the other plates' sideways shifts: tp6 at the p0 end and
                    ' tp8 at the p3 end. This keeps this plate's ends lined up with the
                    ' neighbouring plates where they meet.
                    drawRect(mesh1, (tp2 + p0 + normal1 / 2 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) + vtp2 + tp6), (tp2 + p3 + normal1 / 2 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) - vtp2 + tp8), (tp2 + p3 + normal1 + tp1 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) - vtp2 + tp8), (tp2 + p0 + normal1 + tp1 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) + vtp2 + tp6))
                End If
                If shd(2, 0, shadeID) > 0 Then
                    ' These positions are measured back from p1. Iteration i therefore reaches the
                    ' right edge of opening w_mult − i + 1, and over the whole loop every opening
                    ' gets its p1-side plate.
                    drawRect(mesh1, (tp4 + p1 + normal1 / 2 - (vtp1 * shd_d) - (vtp1 * (i - 1) * (shd_d + shd_w)) + vtp2 + tp6), (tp4 + p2 + normal1 / 2 - (vtp1 * shd_d) - (vtp1 * (i - 1) * (shd_d + shd_w)) - vtp2 + tp8), (tp4 + p2 + normal1 + tp3 - (vtp1 * shd_d) - (vtp1 * (i - 1) * (shd_d + shd_w)) - vtp2 + tp8), (tp4 + p1 + normal1 + tp3 - (vtp1 * shd_d) - (vtp1 * (i - 1) * (shd_d + shd_w)) + vtp2 + tp6))
                End If
                If shd(4, 0, shadeID) > 0 Then
                    ' This plate runs the full opening width along vtp1. Its ends carry tp2 and
                    ' tp4, matching the shifts of the side plates.
                    drawRect(mesh1, (tp6 + p0 + normal1 / 2 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) + vtp2 + tp2), (tp6 + p0 + normal1 / 2 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) + (vtp1 * shd_w) + vtp2 + tp4), (tp6 + p0 + normal1 + tp5 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) + (vtp1 * shd_w) + vtp2 + tp4), (tp6 + p0 + normal1 + tp5 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) + vtp2 + tp2))
                End If
                If shd(7, 0, shadeID) > 0 Then
                    ' The same piece along the p3-side edge, projecting shd(7).
                    drawRect(mesh1, (tp8 + p3 + normal1 / 2 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) - vtp2 + tp2), (tp8 + p3 + normal1 / 2 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) + (vtp1 * shd_w) - vtp2 + tp4), (tp8 + p3 + normal1 + tp7 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) + (vtp1 * shd_w) - vtp2 + tp4), (tp8 + p3 + normal1 + tp7 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) - vtp2 + tp2))
                End If
            Next i

            ' Wraps the finished mesh with front and back materials and adds it to the caller's
            ' group. One model is added per call, however many openings there are.
            object1 = New GeometryModel3D(mesh1, material1)
            object1.BackMaterial = material2
            cube.Children.Add(object1)

            ' A new mesh object is used as the key each time, with shadeID as its value.
            meshes.Add(mesh1, shadeID)

        End If

    End Sub

    ''' <summary>
    ''' Builds one black mesh of blinds over each opening, using per-blind settings from
    ''' Cases(Caseid). Type 1 draws slats running along p0→p1, type 2 draws slats running along
    ''' p0→p3, and type 3 draws a single flat sheet. Any other type leaves the mesh empty, but it is
    ''' still added and recorded.
    ''' </summary>
    Private Sub drawBlind(ByRef cube As Model3DGroup, ByVal p0 As Point3D, ByVal p1 As Point3D, ByVal p2 As Point3D, ByVal p3 As Point3D, ByVal w_length As Double, ByVal w_height As Double, ByVal w_mult As Integer, ByVal blindID As Integer)

        Dim area As Double
        area = w_height * w_length

        If area > 0 Then
            Dim mesh1 As New MeshGeometry3D
            Dim object1 As New GeometryModel3D
            Dim Brush1 As New System.Windows.Media.SolidColorBrush
            Brush1.Color = Colors.Black
            Brush1.Opacity = 1
            Dim material1 As New DiffuseMaterial(Brush1)

            Dim material2 As New DiffuseMaterial(Brush1)

            Dim normal1 As Vector3D = calcnormal(p0, p1, p2)
            normal1.Normalize()
            Dim normal2 As Vector3D = normal1

            normal1 = normal1 * wallthick

            Dim shd_d As Double 'empty area between adjacent blinds
            Dim shd_w As Double 'blinds (overall) width
            Dim shd_h As Double 'blinds (overall) height
            Dim vtp4 As Vector3D
            vtp4 = New Vector3D(0, 0, 0)

            Dim i As Integer


            Dim Q As Vector3D = New Vector3D(0, 0, 0)
            Dim R As Vector3D = New Vector3D(0, 0, 0)

            Dim tp5 As Vector3D
            tp5 = New Vector3D(0, 0, 0)
            Dim tp6 As Vector3D
            tp6 = New Vector3D(0, 0, 0)
            Dim S As Vector3D
            S = New Vector3D(0, 0, 0)
            Dim U As Vector3D
            U = New Vector3D(0, 0, 0)

            Dim Blindseps As Double
            ' Gap and slat width are in the same units as the panel, and both drive the slat count
            ' and the slat positions.
            Blindseps = Cases(Caseid).sngBlindSpacing(blindID)

            Dim Blindwidth As Double
            Blindwidth = Cases(Caseid).sngBlindWidth(blindID)

            Dim vtp1 As Vector3D
            Dim vtp2 As Vector3D
            vtp1 = p1 - p0
            vtp2 = p3 - p0
            Dim l_length As Double
            Dim l_height As Double
            l_length = vtp1.Length
            l_height = vtp2.Length
            vtp1.Normalize()
            vtp2.Normalize()

            shd_w = w_length
            shd_h = w_height

            ' vtp4 must be taken from the unit vtp2 before the next line rescales vtp2 into the
            ' centring offset. For example, shd_h 1.2 gives a vtp4 of length 1.0, which is the
            ' height of the type 3 sheet.
            vtp4 = vtp2 * (shd_h / 1.2)
            vtp2 = vtp2 * ((l_height - shd_h) / 2)

            'if more than 1 hole
            For i = 1 To w_mult

                ' This is the same equal-gap spacing as in drawShade, so blinds line up with the
                ' shade openings for the same inputs.
                shd_d = (l_length - (w_mult * shd_w)) / (w_mult + 1)
                Dim n As Integer

                If Cases(Caseid).intBlindType(blindID) = 1 Then

                    ' The loop below runs 0 to n, giving n + 1 slats. For example, height 1.0,
                    ' slat 0.05 and gap 0.05 give Floor(0.95 / 0.1) = 9, so 10 slats. Option
                    ' Strict Off lets the Double result go into the Integer.
                    n = System.Math.Floor((w_height - Blindwidth) / (Blindseps + Blindwidth))

                    ' Q and R lie in the panel plane, perpendicular to p0→p1. They are sized to
                    ' one gap and one slat, and slat j is stepped j·(R + Q) from the first.
                    Q = Vector3D.CrossProduct(vtp1 / vtp1.Length, normal2) * Blindseps
                    R = Vector3D.CrossProduct(vtp1 / vtp1.Length, normal2) * Blindwidth

                    ' Zero keeps the blind in the plane through p0..p3. Any other value shifts
                    ' every slat by one full wall thickness along the normal.
                    If Cases(Caseid).sngIAMEXTBlind(blindID) = 0 Then
                        For j = 0 To n

                            ' tp5 and tp6 form the slat's leading edge across the opening width,
                            ' and S and U form the trailing edge one slat width further. The four
                            ' corners go to drawRect in ring order.
                            tp5 = p0 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) + vtp2 - (j * R) - (j * Q)
                            tp6 = p0 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) + (vtp1 * shd_w) + vtp2 - (j * R) - (j * Q)
                            S = p0 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) + (vtp1 * shd_w) + vtp2 - ((j + 1) * R) - (j * Q)
                            U = p0 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) + vtp2 - ((j + 1) * R) - (j * Q)

                            ' These offsets rotate the slat about its centre line by sngBlindAngle
                            ' in degrees. Each edge moves ±(w/2)·cos along the normal and
                            ' ±(w/2)·(1 − sin) in-plane. At 90° nothing moves and the slat lies
                            ' flat in the panel. At 0° both edges meet the centre line and stand
                            ' ±w/2 off the panel. At 30° with w = 0.05, the offsets are about
                            ' 0.0217 and 0.0125.
                            tp5 = tp5 - (normal2 * Blindwidth / 2 * System.Math.Cos((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)) - (Vector3D.CrossProduct(vtp1 / vtp1.Length, normal2) * (Blindwidth / 2 - (Blindwidth / 2) * System.Math.Sin((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)))
                            tp6 = tp6 - (normal2 * Blindwidth / 2 * System.Math.Cos((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)) - (Vector3D.CrossProduct(vtp1 / vtp1.Length, normal2) * (Blindwidth / 2 - (Blindwidth / 2) * System.Math.Sin((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)))
                            S = S + (normal2 * Blindwidth / 2 * System.Math.Cos((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)) + (Vector3D.CrossProduct(vtp1 / vtp1.Length, normal2) * (Blindwidth / 2 - (Blindwidth / 2) * System.Math.Sin((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)))
                            U = U + (normal2 * Blindwidth / 2 * System.Math.Cos((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)) + (Vector3D.CrossProduct(vtp1 / vtp1.Length, normal2) * (Blindwidth / 2 - (Blindwidth / 2) * System.Math.Sin((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)))

                            drawRect(mesh1, tp5, tp6, S, U)

                        Next

                    Else

                        For j = 0 To n

                            ' This is the same slat as above, with normal1 added to every corner
                            ' for the shifted placement.
                            tp5 = p0 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) + vtp2 - (j * R) - (j * Q) + normal1
                            tp6 = p0 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) + (vtp1 * shd_w) + vtp2 - (j * R) - (j * Q) + normal1
                            S = p0 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) + (vtp1 * shd_w) + vtp2 - ((j + 1) * R) - (j * Q) + normal1
                            U = p0 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) + vtp2 - ((j + 1) * R) - (j * Q) + normal1

                            tp5 = tp5 - (normal2 * Blindwidth / 2 * System.Math.Cos((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)) - (Vector3D.CrossProduct(vtp1 / vtp1.Length, normal2) * (Blindwidth / 2 - (Blindwidth / 2) * System.Math.Sin((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)))
                            tp6 = tp6 - (normal2 * Blindwidth / 2 * System.Math.Cos((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)) - (Vector3D.CrossProduct(vtp1 / vtp1.Length, normal2) * (Blindwidth / 2 - (Blindwidth / 2) * System.Math.Sin((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)))
                            S = S + (normal2 * Blindwidth / 2 * System.Math.Cos((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)) + (Vector3D.CrossProduct(vtp1 / vtp1.Length, normal2) * (Blindwidth / 2 - (Blindwidth / 2) * System.Math.Sin((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)))
                            U = U + (normal2 * Blindwidth / 2 * System.Math.Cos((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)) + (Vector3D.CrossProduct(vtp1 / vtp1.Length, normal2) * (Blindwidth / 2 - (Blindwidth / 2) * System.Math.Sin((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)))

                            drawRect(mesh1, tp5, tp6, S, U)

                        Next
                    End If


                End If

                If Cases(Caseid).intBlindType(blindID) = 2 Then

                    ' Vertical slats are counted across the opening width instead of its height,
                    ' with the same n + 1 rule.
                    n = System.Math.Floor((w_length - Blindwidth) / (Blindseps + Blindwidth))

                    ' By this point vtp2 has been rescaled to the centring offset, which is zero
                    ' or reversed when the window is as high as the panel or higher. vtp4 keeps
                    ' the p0-to-p3 direction, so the slats take their direction from it.
                    Q = Vector3D.CrossProduct(vtp4 / vtp4.Length, normal2) * Blindseps
                    R = Vector3D.CrossProduct(vtp4 / vtp4.Length, normal2) * Blindwidth

                    If Cases(Caseid).sngIAMEXTBlind(blindID) = 0 Then

                        For j = 0 To n

                            ' Each slat runs the full opening height, from the p0-side edge
                            ' (+vtp2) to the p3-side edge (−vtp2). Its j and j + 1 edges step
                            ' along the panel by R.
                            tp5 = p0 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) + vtp2 + (j * R) + (j * Q)
                            tp6 = p0 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) + vtp2 + ((j + 1) * R) + (j * Q)
                            S = p3 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) - vtp2 + ((j + 1) * R) + (j * Q)
                            U = p3 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) - vtp2 + (j * R) + (j * Q)

                            ' The rotation is the same as for type 1. Here the j edge moves
                            ' against the normal and the j + 1 edge moves with it, so tp5 and U go
                            ' one way and tp6 and S the other.
                            tp5 = tp5 - (normal2 * Blindwidth / 2 * System.Math.Cos((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)) + (Vector3D.CrossProduct(vtp4 / vtp4.Length, normal2) * (Blindwidth / 2 - (Blindwidth / 2) * System.Math.Sin((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)))
                            tp6 = tp6 + (normal2 * Blindwidth / 2 * System.Math.Cos((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)) - (Vector3D.CrossProduct(vtp4 / vtp4.Length, normal2) * (Blindwidth / 2 - (Blindwidth / 2) * System.Math.Sin((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)))
                            S = S + (normal2 * Blindwidth / 2 * System.Math.Cos((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)) - (Vector3D.CrossProduct(vtp4 / vtp4.Length, normal2) * (Blindwidth / 2 - (Blindwidth / 2) * System.Math.Sin((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)))
                            U = U - (normal2 * Blindwidth / 2 * System.Math.Cos((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)) + (Vector3D.CrossProduct(vtp4 / vtp4.Length, normal2) * (Blindwidth / 2 - (Blindwidth / 2) * System.Math.Sin((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)))

                            drawRect(mesh1, tp5, tp6, S, U)

                        Next

                    Else

                        For j = 0 To n

                            tp5 = p0 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) + vtp2 + (j * R) + (j * Q) + normal1
                            tp6 = p0 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) + vtp2 + ((j + 1) * R) + (j * Q) + normal1
                            S = p3 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) - vtp2 + ((j + 1) * R) + (j * Q) + normal1
                            U = p3 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) - vtp2 + (j * R) + (j * Q) + normal1

                            tp5 = tp5 - (normal2 * Blindwidth / 2 * System.Math.Cos((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)) + (Vector3D.CrossProduct(vtp4 / vtp4.Length, normal2) * (Blindwidth / 2 - (Blindwidth / 2) * System.Math.Sin((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)))
                            tp6 = tp6 + (normal2 * Blindwidth / 2 * System.Math.Cos((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)) - (Vector3D.CrossProduct(vtp4 / vtp4.Length, normal2) * (Blindwidth / 2 - (Blindwidth / 2) * System.Math.Sin((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)))
                            S = S + (normal2 * Blindwidth / 2 * System.Math.Cos((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)) - (Vector3D.CrossProduct(vtp4 / vtp4.Length, normal2) * (Blindwidth / 2 - (Blindwidth / 2) * System.Math.Sin((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)))
                            U = U - (normal2 * Blindwidth / 2 * System.Math.Cos((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)) + (Vector3D.CrossProduct(vtp4 / vtp4.Length, normal2) * (Blindwidth / 2 - (Blindwidth / 2) * System.Math.Sin((Cases(Caseid).sngBlindAngle(blindID)) * Math.PI / 180)))

                            drawRect(mesh1, tp5, tp6, S, U)

                        Next

                    End If


                End If


                ' A single sheet covering the opening width and reaching from its p0-side edge up
                ' vtp4, which is shd_h / 1.2 high, so it covers about 83% of the opening.
                If Cases(Caseid).intBlindType(blindID) = 3 Then


                    If Cases(Caseid).sngIAMEXTBlind(blindID) = 0 Then

                        drawRect(mesh1, (p0 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) + vtp2), (p0 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) + (vtp1 * shd_w) + vtp2), (p0 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) + (vtp1 * shd_w) + vtp2 + vtp4), (p0 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) + vtp2 + vtp4))
                    Else
                        ' Same sheet, moved one wall thickness along the normal.
                        drawRect(mesh1, (p0 + normal1 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) + vtp2), (p0 + normal1 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) + (vtp1 * shd_w) + vtp2), (p0 + normal1 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) + (vtp1 * shd_w) + vtp2 + vtp4), (p0 + normal1 + (vtp1 * shd_d) + (vtp1 * (i - 1) * (shd_d + shd_w)) + vtp2 + vtp4))
                    End If
                End If


            Next i

            ' As in drawShade, both faces are painted, and one model is added per call.
            object1 = New GeometryModel3D(mesh1, material1)
            object1.BackMaterial = material2
            cube.Children.Add(object1)

            ' Recorded under blindID as the value, with the new mesh as the key.
            meshes.Add(mesh1, blindID)

        End If

    End Sub
    ''' <summary>
    ''' Adds a rectangle to m1 just beyond the offset wall face, and a matching one to m2 just
    ''' behind the base plane.
    ''' </summary>
    Private Sub drawMeshBothSides(ByRef m1 As MeshGeometry3D, ByRef m2 As MeshGeometry3D, ByVal p0 As Point3D, ByVal p1 As Point3D, ByVal p2 As Point3D, ByVal p3 As Point3D)
        Dim vtp1 As Vector3D
        vtp1 = p1 - p0

        Dim vtp2 As Vector3D = p3 - p0

        ' On a rectangular panel the rectangle spans 40% to 60% of the p0→p1 edge and 10% to 90%
        ' of the p0→p3 edge.
        vtp1 = vtp1 * 0.4
        vtp2 = vtp2 * 0.1
        Dim normal1 As Vector3D
        normal1 = calcnormal(p0, p1, p2)
        normal1.Normalize()
        normal1 = normal1 * wallthick

        Dim pp0a As Point3D
        Dim pp1a As Point3D
        Dim pp2a As Point3D
        Dim pp3a As Point3D

        ' With wallthick 0.3, the m2 copy sits 0.015 behind the panel plane and the m1 copy sits
        ' at 0.315, just clear of a face one wall thickness out.
        pp0a = p0 - (normal1 * 0.05)
        pp1a = p1 - (normal1 * 0.05)
        pp2a = p2 - (normal1 * 0.05)
        pp3a = p3 - (normal1 * 0.05)

        p0 = p0 + (normal1 * 1.05)
        p1 = p1 + (normal1 * 1.05)
        p2 = p2 + (normal1 * 1.05)
        p3 = p3 + (normal1 * 1.05)

        drawRect(m1, (p0 + vtp1 + vtp2), (p1 - vtp1 + vtp2), (p2 - vtp1 - vtp2), (p3 + vtp1 - vtp2))
        ' The corners are given in reverse order. If drawRect builds faces in the order given,
        ' this makes the m2 copy face the opposite way from the m1 copy.
        drawRect(m2, (pp3a + vtp1 - vtp2), (pp2a - vtp1 - vtp2), (pp1a - vtp1 + vtp2), (pp0a + vtp1 + vtp2))

    End Sub

End Class

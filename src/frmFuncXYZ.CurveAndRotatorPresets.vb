' Menu handlers that load preset example plots into the form's input boxes, plus small handlers
' that keep related controls in step. Each preset sets the data source, parameter ranges, the
' formula in txtXFunc and the X/Y/Z axis origin, limits and tick steps, so changing one preset
' leaves the others as they are. Some presets finish by showing a notice through UseZ2 or UseZ1,
' and the plane preset fills DataObj with a fixed grid instead of a formula.
Option Strict Off
Option Explicit On

Partial Friend Class frmFuncXYZ
    Inherits System.Windows.Forms.Form

    Private Sub Menu3DLineSphere_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Menu3DLineSphere.Click
        ' Single-parameter (optDataType(1)) sphere: T runs 0 to 59 in 1800 samples, about 30.5 per
        ' unit. U=2*PI*T makes one full circle per unit of T, and V=int(T)*2*PI/60 turns 6 degrees
        ' per whole T, so the curve traces 60 meridians at V=0 to 354 degrees on a radius-2.5
        ' sphere.
        chkUseData.Checked = False
        optDataType(1).Checked = True
        txtMin.Text = "-3"
        txtMax.Text = "3"
        txtMin2.Text = "-3"
        txtMax2.Text = "3"
        txtMinT.Text = "0"
        txtMaxT.Text = "59"
        txtNumT.Text = "1800"
        txtXFunc.Text = "R=2.5:U=2*PI*T:V=int(T)*2*PI/60:X=R*sin(U)*cos(V):Y=R*sin(U)*sin(V):Z=R*cos(U)"
        chkLineColor.Checked = False
        chkUseZ.Checked = True
        chkUseXY.Checked = True
        txtOrgX.Text = "0"
        txtLimX1.Text = "-3"
        txtLimX2.Text = "3"
        txtTickX.Text = "1"
        txtSmTickX.Text = "0.5"
        txtOrgY.Text = "0"
        txtLimY1.Text = "-3"
        txtLimY2.Text = "3"
        txtTickY.Text = "1"
        txtSmTickY.Text = "0.5"
        txtOrgZ.Text = "0"
        txtLimZ1.Text = "-3"
        txtLimZ2.Text = "3"
        txtTickZ.Text = "1"
        txtSmTickZ.Text = "1"
    End Sub

    Private Sub MenuY2Rotator_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuY2Rotator.Click
        ' Two-parameter surface: X is an angle from 0 to 2*PI and Y is a radius from 0 to 1, so
        ' (X1,Y1,Z1) is a paraboloid of revolution about Z and Z2=-Z1 mirrors it below the XY
        ' plane; both halves fit the ±1 axis limits.
        chkUseData.Checked = False
        optDataType(0).Checked = True
        txtMin.Text = "0"
        txtMax.Text = "2*PI"
        txtPoints.Text = "200"
        txtNumLines2.Text = "40"
        txtMin2.Text = "0"
        txtMax2.Text = "1"
        txtPoints2.Text = "100"
        txtNumLines.Text = "20"
        txtXFunc.Text = "X1=-Y*cos(X):Y1=Y*sin(X):Z1=Y^2:X2=X1:Y2=Y1:Z2=-Z1"
        chkUseZ.Checked = True
        chkUseXY.Checked = False
        txtOrgX.Text = "0"
        txtLimX1.Text = "-1"
        txtLimX2.Text = "1"
        txtTickX.Text = "1"
        txtSmTickX.Text = "0.5"
        txtOrgY.Text = "0"
        txtLimY1.Text = "-1"
        txtLimY2.Text = "1"
        txtTickY.Text = "1"
        txtSmTickY.Text = "0.5"
        txtOrgZ.Text = "0"
        txtLimZ1.Text = "-1"
        txtLimZ2.Text = "1"
        txtTickZ.Text = "1"
        txtSmTickZ.Text = "0.5"
        UseZ2()
    End Sub

    ''' <summary>
    ''' Shows a notice, with &lt;BR&gt; as line breaks, saying the preset draws Z1=F(X1,Y1) and
    ''' Z2=F(X2,Y2), with X1/Y1 and X2/Y2 giving the coordinates, rather than Z=F(X,Y); the
    ''' MfMake-style grid is not touched here.
    ''' </summary>
    Private Sub UseZ2()
        GMsgBox("この例ではZ=F(X,Y)ではなく、Z1=F(X1,Y1)、Z2=F(X2, Y2)の関数を描いています。<BR>" _
            & "Z1を使うときのX座標、Y座標はX1、Y1で与えます。<BR>" _
            & "Z2を使うときのX座標、Y座標はX2、Y2で与えます。", MsgBoxStyle.Information, "", Nothing, 0)
    End Sub

    Private Sub MenuY2Rotator2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuY2Rotator2.Click
        chkUseData.Checked = False
        optDataType(0).Checked = True
        txtMin.Text = "0"
        txtMax.Text = "2*PI"
        txtPoints.Text = "200"
        txtNumLines2.Text = "40"
        txtMin2.Text = "0"
        txtMax2.Text = "1"
        txtPoints2.Text = "100"
        txtNumLines.Text = "20"
        ' Same paraboloid pair as MenuY2Rotator, but Y and Z swap roles, so the axis of revolution
        ' is Y and Y2=-Y1 gives the mirror half.
        txtXFunc.Text = "X1=-Y*cos(X):Z1=Y*sin(X):Y1=Y^2:X2=X1:Z2=Z1:Y2=-Y1"
        chkUseZ.Checked = True
        chkUseXY.Checked = False
        txtOrgX.Text = "0"
        txtLimX1.Text = "-1"
        txtLimX2.Text = "1"
        txtTickX.Text = "1"
        txtSmTickX.Text = "0.5"
        txtOrgY.Text = "0"
        txtLimY1.Text = "-1"
        txtLimY2.Text = "1"
        txtTickY.Text = "1"
        txtSmTickY.Text = "0.5"
        txtOrgZ.Text = "0"
        txtLimZ1.Text = "-1"
        txtLimZ2.Text = "1"
        txtTickZ.Text = "1"
        txtSmTickZ.Text = "0.5"
        UseZ2()
    End Sub

    Private Sub MenuHypRotator_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuHypRotator.Click
        ' One-sheet hyperboloid with K=sqr(10) (about 3.162). Y spans ±1.84, where cosh is about
        ' 3.23 and sinh about 3.07, so the radius reaches about 10.2 and Z about ±9.7 against the
        ' ±10 axis limits. UseZ1 is passed an empty string.
        chkUseData.Checked = False
        optDataType(0).Checked = True
        txtMin.Text = "0"
        txtMax.Text = "2*PI"
        txtPoints.Text = "200"
        txtNumLines2.Text = "40"
        txtMin2.Text = "-1.84"
        txtMax2.Text = "1.84"
        txtPoints2.Text = "100"
        txtNumLines.Text = "40"
        txtXFunc.Text = "K=sqr(10):X1=K*cosh(Y)*cos(X):Y1=K*cosh(Y)*sin(X):Z1=K*sinh(Y)"
        chkUseZ.Checked = True
        chkUseXY.Checked = False
        txtOrgX.Text = "0"
        txtLimX1.Text = "-10"
        txtLimX2.Text = "10"
        txtTickX.Text = "10"
        txtSmTickX.Text = "5"
        txtOrgY.Text = "0"
        txtLimY1.Text = "-10"
        txtLimY2.Text = "10"
        txtTickY.Text = "10"
        txtSmTickY.Text = "5"
        txtOrgZ.Text = "0"
        txtLimZ1.Text = "-10"
        txtLimZ2.Text = "10"
        txtTickZ.Text = "10"
        txtSmTickZ.Text = "5"
        UseZ1("")
    End Sub

    Private Sub MenuHypRotator2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuHypRotator2.Click
        chkUseData.Checked = False
        optDataType(0).Checked = True
        txtMin.Text = "0"
        txtMax.Text = "2*PI"
        txtPoints.Text = "200"
        txtNumLines2.Text = "40"
        txtMin2.Text = "-1.84"
        txtMax2.Text = "1.84"
        txtPoints2.Text = "100"
        txtNumLines.Text = "40"
        ' Same hyperboloid as MenuHypRotator with Y and Z swapped, so the axis of the surface is
        ' Y.
        txtXFunc.Text = "K=sqr(10):X1=K*cosh(Y)*cos(X):Z1=K*cosh(Y)*sin(X):Y1=K*sinh(Y)"
        chkUseZ.Checked = True
        chkUseXY.Checked = False
        txtOrgX.Text = "0"
        txtLimX1.Text = "-10"
        txtLimX2.Text = "10"
        txtTickX.Text = "10"
        txtSmTickX.Text = "5"
        txtOrgY.Text = "0"
        txtLimY1.Text = "-10"
        txtLimY2.Text = "10"
        txtTickY.Text = "10"
        txtSmTickY.Text = "5"
        txtOrgZ.Text = "0"
        txtLimZ1.Text = "-10"
        txtLimZ2.Text = "10"
        txtTickZ.Text = "10"
        txtSmTickZ.Text = "5"
        UseZ1("")
    End Sub

    Private Sub txtLBoundZ_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtLBoundZ.KeyDown
        ' KeyDown fires for any key, arrows and Tab included, so any keypress in the box ticks
        ' chkLBoundZ and turns the lower Z bound on.
        chkLBoundZ.Checked = True
    End Sub
    Private Sub txtUBoundZ_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtUBoundZ.KeyDown
        ' Mirrors the lower-bound handler: any keypress in txtUBoundZ ticks chkUBoundZ.
        chkUBoundZ.Checked = True
    End Sub

    Private Sub MenuXZLine_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuXZLine.Click
        chkUseData.Checked = False
        optDataType(0).Checked = True
        ' Unit-step response of a second-order system: X is time from 0 to 10, Y is the damping
        ' ratio zeta from 0.2 to 1.4 over 20 lines, and wn=2*pi*0.5 is PI rad/s. Nested if() picks
        ' the underdamped (zeta<1), critically damped (zeta==1) or overdamped branch; v is
        ' reassigned in each branch, so it only holds that branch's root.
        cmbPlotStyle.SelectedIndex = 5
        txtMin.Text = "0"
        txtMax.Text = "10"
        txtPoints.Text = "200"
        txtNumLines.Text = "20"
        txtMin2.Text = "0.2"
        txtMax2.Text = "1.4"
        txtXFunc.Text = "zeta=Y:wn=2*pi*0.5:wx=wn*X:if(zeta<1," _
                    & "v=sqr(1-zeta^2):1-1/v*exp(-zeta*wx)*sin(v*wx+atan2(v,zeta))," _
                    & "if(zeta==1,1-exp(-wx)*(wx+1)," _
                    & "v=sqr(zeta^2-1):1-(zeta+v)/(2*v)*exp(-(zeta-v)*wx)+(zeta-v)/(2*v)*exp(-(zeta+v)*wx)))"
        chkUseZ.Checked = True
        chkUseXY.Checked = True

        ' Setting Checked in code raises CheckedChanged only when the value really changes, so the
        ' handlers below run UpdateControls only when this preset flips a box.
        chkIgnoreX.Checked = True
        chkIgnoreY.Checked = False
        txtOrgX.Text = "0"
        txtLimX1.Text = "0"
        txtLimX2.Text = "10"
        txtTickX.Text = "5"
        txtSmTickX.Text = "1"
        txtTickLenX.Text = "2"
        txtSmTickLenX.Text = "2"
        txtTickSpaceX.Text = "5"

        txtOrgY.Text = "0.2"
        txtLimY1.Text = "0.2"
        txtLimY2.Text = "1.4"
        txtTickY.Text = "0.4"
        txtSmTickY.Text = "0.2"
        txtTickLenY.Text = "20"
        txtSmTickLenY.Text = "20"
        txtTickSpaceY.Text = "50"

        txtOrgZ.Text = "0"
        txtLimZ1.Text = "-0.5"
        txtLimZ2.Text = "1.5"
        txtTickZ.Text = "0.5"
        txtSmTickZ.Text = "0.1"
        txtTickLenZ.Text = "2"
        txtSmTickLenZ.Text = "0"
        txtTickSpaceZ.Text = "4"
        ' For zeta=0.2 the peak response is about 1.53, which makes the Z range of -0.5 to 1.5 the
        ' one that decides how much of the first overshoot is drawn.
        txtAzimuth.Text = "20"
        txtElevation.Text = "30"
    End Sub

    Private Sub chkIgnoreX_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkIgnoreX.CheckedChanged
        UpdateControls()
    End Sub

    Private Sub chkIgnoreY_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkIgnoreY.CheckedChanged
        UpdateControls()
    End Sub

    Private Sub Menu3DLinePlane_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Menu3DLinePlane.Click
        ' chkUseData is on and txtXFunc is cleared, so this preset plots the fixed values built
        ' into DataObj below rather than a formula.
        chkUseData.Checked = True
        optDataType(1).Checked = True
        txtMin.Text = "-3"
        txtMax.Text = "3"
        txtMin2.Text = "-3"
        txtMax2.Text = "3"
        txtMinT.Text = "-3"
        txtMaxT.Text = "3"
        txtNumT.Text = "200"
        txtXFunc.Text = ""
        chkLineColor.Checked = True
        chkFillColor.Checked = True
        chkUseZ.Checked = True
        chkUseXY.Checked = True

        Dim nx As Integer
        Dim ny As Integer
        nx = 3
        ny = 6
        ' A new MfMake replaces any earlier DataObj. Eighteen values are added, matching nx*ny =
        ' 3*6, each with 0.0 as its second argument; their range of -9 to 3 falls within the ±9 Z
        ' limits set below.
        DataObj = New MfMake
        With DataObj
            .ForceAddData(3.0!, 0.0!)
            .ForceAddData(3.0!, 0.0!)
            .ForceAddData(1.5!, 0.0!)
            .ForceAddData(3.0!, 0.0!)
            .ForceAddData(-3.0!, 0.0!)
            .ForceAddData(-7.5!, 0.0!)
            .ForceAddData(1.5!, 0.0!)
            .ForceAddData(-3.0!, 0.0!)
            .ForceAddData(-9.0!, 0.0!)
            .ForceAddData(-3.0!, 0.0!)
            .ForceAddData(0.0!, 0.0!)
            .ForceAddData(-9.0!, 0.0!)
            .ForceAddData(-3.0!, 0.0!)
            .ForceAddData(3.0!, 0.0!)
            .ForceAddData(-4.5!, 0.0!)
            .ForceAddData(3.0!, 0.0!)
            .ForceAddData(3.0!, 0.0!)
            .ForceAddData(1.5!, 0.0!)

            ' MinStr and MaxStr carry the grid sizes 3 and 6 as strings, not value bounds.
            .MinStr = nx.ToString
            .MaxStr = ny.ToString
        End With
        txtPoints.Text = nx.ToString
        txtNumLines.Text = ny.ToString
        ' The second direction swaps the counts (6 points, 3 lines) so that both grid directions
        ' describe the same 3-by-6 layout.
        txtPoints2.Text = ny.ToString
        txtNumLines2.Text = nx.ToString

        txtOrgX.Text = "0"
        txtLimX1.Text = "-3"
        txtLimX2.Text = "3"
        txtTickX.Text = "1"
        txtSmTickX.Text = "0.5"
        txtOrgY.Text = "0"
        txtLimY1.Text = "-3"
        txtLimY2.Text = "3"
        txtTickY.Text = "1"
        txtSmTickY.Text = "0.5"
        txtOrgZ.Text = "0"
        txtLimZ1.Text = "-9"
        txtLimZ2.Text = "9"
        txtTickZ.Text = "3"
        txtSmTickZ.Text = "3"
    End Sub

    Private Sub Menu3DLineDisk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Menu3DLineDisk.Click
        chkUseData.Checked = False
        optDataType(1).Checked = True
        txtMin.Text = "-3"
        txtMax.Text = "3"
        txtMin2.Text = "-3"
        txtMax2.Text = "3"
        txtMinT.Text = "0"
        txtMaxT.Text = "2*PI"
        txtNumT.Text = "200"
        ' A radius-2 circle in T is tilted onto the plane Z=X; chkFillColor is on while
        ' chkLineColor is off.
        txtXFunc.Text = "X=2*cos(T):Y=2*sin(T):Z=X"
        chkLineColor.Checked = False
        chkFillColor.Checked = True
        chkUseZ.Checked = True
        chkUseXY.Checked = True
        txtOrgX.Text = "0"
        txtLimX1.Text = "-3"
        txtLimX2.Text = "3"
        txtTickX.Text = "1"
        txtSmTickX.Text = "0.5"
        txtOrgY.Text = "0"
        txtLimY1.Text = "-3"
        txtLimY2.Text = "3"
        txtTickY.Text = "1"
        txtSmTickY.Text = "0.5"
        txtOrgZ.Text = "0"
        txtLimZ1.Text = "-3"
        txtLimZ2.Text = "3"
        txtTickZ.Text = "1"
        txtSmTickZ.Text = "1"
    End Sub

End Class

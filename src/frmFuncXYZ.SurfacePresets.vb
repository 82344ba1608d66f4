' Menu handlers that load ready-made example plots into the form's input controls. Each handler
' first clears chkUseData and picks a mode through optDataType: index 0 takes a grid over the X
' range (txtMin/txtMax) and the second range (txtMin2/txtMax2), and index 1 takes a curve over T
' (txtMinT/txtMaxT/txtNumT). It then writes the expression into txtXFunc and sets the axis
' origins, limits and ticks to fit the result. Several handlers end by calling UseZ1, which shows
' a note on the X1/Y1/Z1 form of the expression.
Option Strict On
Option Explicit On

Partial Friend Class frmFuncXYZ
    Inherits System.Windows.Forms.Form

    Private Sub MenuHemisphereBottom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuHemisphereBottom.Click
        ' Clearing chkUseData comes first, so the preset draws from the expression in txtXFunc.
        chkUseData.Checked = False : optDataType(0).Checked = True
        txtMin.Text = "0" : txtMax.Text = "2*PI" : txtPoints.Text = "200"
        ' Y runs only from -PI/2 to 0, so sin(Y) stays at or below 0 and Z1 covers the lower half
        ' of the unit sphere, from -1 up to 0.
        txtNumLines2.Text = "40" : txtMin2.Text = "-PI/2" : txtMax2.Text = "0" : txtPoints2.Text = "100"
        txtNumLines.Text = "20"
        ' The second surface, Z2=0 at (X1,-Y1), is a flat disk that closes the hemisphere. The
        ' message below says Y2=-Y1 reverses its direction of travel so its faces line up with the
        ' hemisphere's faces.
        txtXFunc.Text = "X1=cos(X)*cos(Y):Y1=sin(X)*cos(Y):Z1=sin(Y):X2=X1:Y2=-Y1:Z2=0"
        chkUseZ.Checked = True : chkUseXY.Checked = False
        txtOrgX.Text = "0" : txtLimX1.Text = "-1" : txtLimX2.Text = "1" : txtTickX.Text = "1" : txtSmTickX.Text = "0.5"
        txtOrgY.Text = "0" : txtLimY1.Text = "-1" : txtLimY2.Text = "1" : txtTickY.Text = "1" : txtSmTickY.Text = "0.5"
        txtOrgZ.Text = "0" : txtLimZ1.Text = "-1" : txtLimZ2.Text = "1" : txtTickZ.Text = "1" : txtSmTickZ.Text = "0.5"
        GMsgBox("この例では半球をZ1=F(X1,Y1)、底面をZ2=G(X2,Y2)で描いています。<BR>" _
            & "Z1のX、Y座標はX1、Y1で、Z2のX、Y座標はX2、Y2で与えます。<BR>" _
            & "面の表裏を合わせるために「Y2=-Y1」にして逆回りにしています。", vbInformation, "", Nothing, 0)
    End Sub

    Private Sub MenuHemisphereBottom1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuHemisphereBottom1.Click
        chkUseData.Checked = False : optDataType(0).Checked = True
        txtMin.Text = "0" : txtMax.Text = "2*PI" : txtPoints.Text = "200"
        ' Unlike the handler above, Y spans the full -PI/2 to PI/2 here. The factor (Y<0) in the
        ' expression below leaves only the lower half of the sphere shaped.
        txtNumLines2.Text = "40" : txtMin2.Text = "-PI/2" : txtMax2.Text = "PI/2" : txtPoints2.Text = "100"
        txtNumLines.Text = "41"
        txtXFunc.Text = "X1=cos(X)*cos(Y):Y1=sin(X)*cos(Y):Z1=sin(Y)*(Y<0)"
        chkUseZ.Checked = True : chkUseXY.Checked = False
        txtOrgX.Text = "0" : txtLimX1.Text = "-1" : txtLimX2.Text = "1" : txtTickX.Text = "1" : txtSmTickX.Text = "0.5"
        txtOrgY.Text = "0" : txtLimY1.Text = "-1" : txtLimY2.Text = "1" : txtTickY.Text = "1" : txtSmTickY.Text = "0.5"
        txtOrgZ.Text = "0" : txtLimZ1.Text = "-1" : txtLimZ2.Text = "1" : txtTickZ.Text = "1" : txtSmTickZ.Text = "0.5"
        UseZ1()
    End Sub

    Private Sub UseZ1(Optional ByVal s As String = "")
        ' The "<BR>" prefix is added only to a non-empty extra line, so a call with no argument
        ' ends the message without a trailing break.
        If Len(s) > 0 Then s = "<BR>" & s
        GMsgBox("この例ではZ=F(X,Y)ではなく、Z1=F(X1,Y1)の関数を描いています。<BR>" _
            & "Z1を使うときのX座標、Y座標はX1、Y1で与えます。" & s, vbInformation, "", Nothing, 0)
    End Sub

    Private Sub MenuMountainHole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuMountainHole.Click
        chkUseData.Checked = False : optDataType(0).Checked = True
        txtMin.Text = "-3" : txtMax.Text = "3" : txtPoints.Text = "200"
        txtNumLines.Text = "30"
        txtMin2.Text = "-3" : txtMax2.Text = "3" : txtPoints2.Text = "200"
        txtNumLines2.Text = "30"
        ' A peak and a pit of height 9 at (1,1) and (-1,-1). At (1,1) the first term is 9/exp(0)=9
        ' and the second is 9/exp(8), about 0.003, so Z is about 9. This is why the Z limits below
        ' are ±9 with ticks of 3.
        txtXFunc.Text = "9/exp((X-1)^2+(Y-1)^2)-9/exp((X+1)^2+(Y+1)^2)"
        chkUseZ.Checked = True : chkUseXY.Checked = True
        txtOrgX.Text = "0" : txtLimX1.Text = "-3" : txtLimX2.Text = "3" : txtTickX.Text = "1" : txtSmTickX.Text = "0.5"
        txtOrgY.Text = "0" : txtLimY1.Text = "-3" : txtLimY2.Text = "3" : txtTickY.Text = "1" : txtSmTickY.Text = "0.5"
        txtOrgZ.Text = "0" : txtLimZ1.Text = "-9" : txtLimZ2.Text = "9" : txtTickZ.Text = "3" : txtSmTickZ.Text = "1"
    End Sub

    Private Sub MenuRide_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuRide.Click
        chkUseData.Checked = False : optDataType(0).Checked = True
        txtMin.Text = "-1.5" : txtMax.Text = "1.5" : txtPoints.Text = "200"
        txtNumLines.Text = "30"
        txtMin2.Text = "-1.5" : txtMax2.Text = "1.5" : txtPoints2.Text = "200"
        txtNumLines2.Text = "30"
        ' The expression equals X^4-Y^4, a saddle. At X=1.5, Y=0 it gives 5.0625, just past the Z
        ' limit of 5.
        txtXFunc.Text = "(X^2+Y^2)*(X^2-Y^2)"
        chkUseZ.Checked = True : chkUseXY.Checked = True
        txtOrgX.Text = "0" : txtLimX1.Text = "-1.5" : txtLimX2.Text = "1.5" : txtTickX.Text = "1" : txtSmTickX.Text = "0.5"
        txtOrgY.Text = "0" : txtLimY1.Text = "-1.5" : txtLimY2.Text = "1.5" : txtTickY.Text = "1" : txtSmTickY.Text = "0.5"
        txtOrgZ.Text = "0" : txtLimZ1.Text = "-5" : txtLimZ2.Text = "5" : txtTickZ.Text = "5" : txtSmTickZ.Text = "1"
    End Sub

    Private Sub MenuSinc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSinc.Click
        chkUseData.Checked = False : optDataType(0).Checked = True
        txtMin.Text = "-10" : txtMax.Text = "10" : txtPoints.Text = "200"
        txtNumLines.Text = "50"
        txtMin2.Text = "-10" : txtMax2.Text = "10" : txtPoints2.Text = "200"
        txtNumLines2.Text = "50"
        ' The if(R==0,...) guard keeps 0/0 from occurring at the origin and supplies the limit
        ' value 1 there. The lowest value of sin(R)/R is about -0.217, near R=4.49, so the Z range
        ' -0.5 to 1 holds the whole surface.
        txtXFunc.Text = "R=sqr(X*X+Y*Y):Z=if(R==0,1,sin(R)/R)"
        chkUseZ.Checked = True : chkUseXY.Checked = True
        txtOrgX.Text = "0" : txtLimX1.Text = "-10" : txtLimX2.Text = "10" : txtTickX.Text = "5" : txtSmTickX.Text = "1"
        txtOrgY.Text = "0" : txtLimY1.Text = "-10" : txtLimY2.Text = "10" : txtTickY.Text = "5" : txtSmTickY.Text = "1"
        txtOrgZ.Text = "0" : txtLimZ1.Text = "-0.5" : txtLimZ2.Text = "1" : txtTickZ.Text = "0.5" : txtSmTickZ.Text = "0.1"
    End Sub

    Private Sub MenuSlantCircle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSlantCircle.Click
        chkUseData.Checked = False : optDataType(0).Checked = True
        txtMin.Text = "0" : txtMax.Text = "2*PI" : txtPoints.Text = "200"
        ' With R=Y/10, the Y range 0 to 10 maps to radii 0 to 1.
        txtNumLines2.Text = "61" : txtMin2.Text = "0" : txtMax2.Text = "10" : txtPoints2.Text = "100"
        txtNumLines.Text = "11"
        ' Z1=X1 tilts the disk onto the plane z=x. For example, at R=1 and X=0 the point is
        ' (1,0,1).
        txtXFunc.Text = "R=Y/10:X1=R*cos(-X):Y1=R*sin(-X):Z1=X1"
        chkUseZ.Checked = True : chkUseXY.Checked = False
        txtOrgX.Text = "0" : txtLimX1.Text = "-1" : txtLimX2.Text = "1" : txtTickX.Text = "1" : txtSmTickX.Text = "0.5"
        txtOrgY.Text = "0" : txtLimY1.Text = "-1" : txtLimY2.Text = "1" : txtTickY.Text = "1" : txtSmTickY.Text = "0.5"
        txtOrgZ.Text = "0" : txtLimZ1.Text = "-1" : txtLimZ2.Text = "1" : txtTickZ.Text = "1" : txtSmTickZ.Text = "0.5"
        UseZ1("X1=R*cos(X)ではなくX1=R*cos(-X)にしているのは、" _
            & "光源指定で面を描くときに上側を表にするためです。")
    End Sub

    Private Sub MenuSphere_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSphere.Click
        chkUseData.Checked = False : optDataType(0).Checked = True
        txtMin.Text = "0" : txtMax.Text = "2*PI" : txtPoints.Text = "200"
        txtNumLines2.Text = "40" : txtMin2.Text = "-PI/2" : txtMax2.Text = "PI/2" : txtPoints2.Text = "100"
        txtNumLines.Text = "40"
        txtXFunc.Text = "X1=cos(X)*cos(Y):Y1=sin(X)*cos(Y):Z1=sin(Y)"
        chkUseZ.Checked = True : chkUseXY.Checked = False
        txtOrgX.Text = "0" : txtLimX1.Text = "-1" : txtLimX2.Text = "1" : txtTickX.Text = "1" : txtSmTickX.Text = "0.5"
        txtOrgY.Text = "0" : txtLimY1.Text = "-1" : txtLimY2.Text = "1" : txtTickY.Text = "1" : txtSmTickY.Text = "0.5"
        txtOrgZ.Text = "0" : txtLimZ1.Text = "-1" : txtLimZ2.Text = "1" : txtTickZ.Text = "1" : txtSmTickZ.Text = "0.5"
        UseZ1()
    End Sub

    Private Sub MenuSpiral_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSpiral.Click
        ' Index 1 switches to a curve in T, so txtPoints and the line counts are not set here.
        chkUseData.Checked = False : optDataType(1).Checked = True
        txtMin.Text = "-3" : txtMax.Text = "3" : txtMin2.Text = "-3" : txtMax2.Text = "3"
        ' T runs from -9 to 9 and the angle is PI*T, so the 18 units give 9 full turns. The 1800
        ' samples work out to 100 per unit of T.
        txtMinT.Text = "-9" : txtMaxT.Text = "9" : txtNumT.Text = "1800"
        txtXFunc.Text = "X=2*cos(PI*T):Y=2*sin(PI*T):Z=T"
        ' The radius of 2 sits inside the ±3 XY limits, and Z=T matches the ±9 Z limits.
        chkLineColor.Checked = False : chkUseZ.Checked = True : chkUseXY.Checked = True
        txtOrgX.Text = "0" : txtLimX1.Text = "-3" : txtLimX2.Text = "3" : txtTickX.Text = "1" : txtSmTickX.Text = "0.5"
        txtOrgY.Text = "0" : txtLimY1.Text = "-3" : txtLimY2.Text = "3" : txtTickY.Text = "1" : txtSmTickY.Text = "0.5"
        txtOrgZ.Text = "0" : txtLimZ1.Text = "-9" : txtLimZ2.Text = "9" : txtTickZ.Text = "3" : txtSmTickZ.Text = "1"
    End Sub

    Private Sub MenuSpiralPlane_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSpiralPlane.Click
        chkUseData.Checked = False : optDataType(0).Checked = True
        ' X from 0 to 6*PI gives three turns. Y from 2 to 10 gives radii 0.2 to 1 through R=Y/10,
        ' which leaves a hole at the centre.
        txtMin.Text = "0" : txtMax.Text = "6*PI" : txtPoints.Text = "200"
        txtNumLines2.Text = "61" : txtMin2.Text = "2" : txtMax2.Text = "10" : txtPoints2.Text = "100"
        txtNumLines.Text = "9"
        ' Z1=X/6/PI rises from 0 to 1 over the three turns, which is why the Z limits below run
        ' from 0 to 1.
        txtXFunc.Text = "R=Y/10:X1=R*cos(-X):Y1=R*sin(-X):Z1=X/6/PI"
        chkUseZ.Checked = True : chkUseXY.Checked = False
        txtOrgX.Text = "0" : txtLimX1.Text = "-1" : txtLimX2.Text = "1" : txtTickX.Text = "1" : txtSmTickX.Text = "0.5"
        txtOrgY.Text = "0" : txtLimY1.Text = "-1" : txtLimY2.Text = "1" : txtTickY.Text = "1" : txtSmTickY.Text = "0.5"
        txtOrgZ.Text = "0" : txtLimZ1.Text = "0" : txtLimZ2.Text = "1" : txtTickZ.Text = "1" : txtSmTickZ.Text = "0.5"
        UseZ1("X1=R*cos(X)ではなくX1=R*cos(-X)にしているのは、" _
            & "光源指定で面を描くときに上側を表にするためです。")
    End Sub

    Private Sub MenuVortex_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuVortex.Click
        chkUseData.Checked = False : optDataType(1).Checked = True
        txtMin.Text = "-3" : txtMax.Text = "3" : txtMin2.Text = "-3" : txtMax2.Text = "3"
        txtMinT.Text = "-9" : txtMaxT.Text = "9" : txtNumT.Text = "1800"
        ' K=(9+T)/6 grows the radius from 0 at T=-9 to 3 at T=9. This fills the ±3 XY limits
        ' exactly as the curve climbs through Z=T.
        txtXFunc.Text = "K=(9+T)/6:X=K*cos(PI*T):Y=K*sin(PI*T):Z=T"
        chkLineColor.Checked = False : chkUseZ.Checked = True : chkUseXY.Checked = True
        txtOrgX.Text = "0" : txtLimX1.Text = "-3" : txtLimX2.Text = "3" : txtTickX.Text = "1" : txtSmTickX.Text = "0.5"
        txtOrgY.Text = "0" : txtLimY1.Text = "-3" : txtLimY2.Text = "3" : txtTickY.Text = "1" : txtSmTickY.Text = "0.5"
        txtOrgZ.Text = "0" : txtLimZ1.Text = "-9" : txtLimZ2.Text = "9" : txtTickZ.Text = "3" : txtSmTickZ.Text = "1"
    End Sub

    Private Sub MenuWave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuWave.Click
        chkUseData.Checked = False : optDataType(0).Checked = True
        txtMin.Text = "-10" : txtMax.Text = "10" : txtPoints.Text = "200"
        txtNumLines.Text = "50"
        txtMin2.Text = "-10" : txtMax2.Text = "10" : txtPoints2.Text = "200"
        txtNumLines2.Text = "50"
        txtXFunc.Text = "Z=sin(X)*cos(Y)/5"
        ' chkUseZ is cleared here, unlike the other presets, and txtColMapMin/txtColMapMax are set
        ' instead.
        chkUseZ.Checked = False
        ' The surface's amplitude is 1/5=0.2, so the colour-map range of ±0.3 spans every value
        ' with some margin.
        txtColMapMin.Text = "-0.3" : txtColMapMax.Text = "0.3"
        chkUseXY.Checked = True
        txtOrgX.Text = "0" : txtLimX1.Text = "-10" : txtLimX2.Text = "10" : txtTickX.Text = "5" : txtSmTickX.Text = "1"
        txtOrgY.Text = "0" : txtLimY1.Text = "-10" : txtLimY2.Text = "10" : txtTickY.Text = "5" : txtSmTickY.Text = "1"
        txtOrgZ.Text = "0" : txtLimZ1.Text = "-1" : txtLimZ2.Text = "1" : txtTickZ.Text = "0.5" : txtSmTickZ.Text = "0.1"
    End Sub
End Class

' Redraws the plots, or updates the axes, of every plot on a page object, and skips a null or
' empty page.
Imports System.Math
Imports System.Reflection
Imports System.Runtime.Serialization.Formatters.Binary
Partial Module modMain


#Region "MetafileComposer function and subroutine"


    Public Sub UpdateDrawPlots(ByVal c As MfPageObj)
        If c Is Nothing OrElse c.Count = 0 Then Exit Sub

        For Each plot As MfMake In c
            ' With ExchangeXY set, the plot is rotated left using MinX, MinY and MaxX before
            ' drawing and rotated right using MinX, MinY and MaxY after, and each rotation is
            ' preceded by ClearOperation.
            If plot.ExchangeXY Then
                ClearOperation()
                plot.RotateLeft(plot.MinX, plot.MinY, plot.MaxX)
                UpdateDrawPlot(plot, True)
                ClearOperation()
                plot.RotateRight(plot.MinX, plot.MinY, plot.MaxY)
            Else
                UpdateDrawPlot(plot, True)
            End If
        Next

    End Sub

    Public Sub UpdateGraphAxes(ByVal c As MfPageObj)
        If c Is Nothing OrElse c.Count = 0 Then Exit Sub

        For Each plot As MfMake In c
            ' Unlike drawing, axis updates apply no rotation to ExchangeXY plots.
            UpdateGraphAxis(plot, False)
        Next

    End Sub
#End Region

End Module

Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' Types and helpers shared by the GDI and GDI+ drawing code.
''' </summary>
Module modGdip

    ''' <summary>The Win32 RECT layout: four Integers, left, top, right, bottom.</summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure RECTL
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

End Module

' Holds private state for the partial Charts2008 class and imports PowerPoint, Excel and Graph
' interop types, with enum aliases so the class can name them without qualification. Option Strict
' On makes late binding and implicit narrowing into compile errors, so interop values typed Object
' need explicit casts.
Option Strict On
Option Explicit On 

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports XlStartMode = Microsoft.Office.Interop.Excel.XlStartMode
Imports XlLegendPosition = Microsoft.Office.Interop.Excel.XlLegendPosition
Imports XlLineStyle = Microsoft.Office.Interop.Excel.XlLineStyle
Imports XlRgbColor = Microsoft.Office.Interop.Excel.XlRgbColor
Imports XlCalculation = Microsoft.Office.Interop.Excel.XlCalculation
Imports XlPattern = Microsoft.Office.Interop.Excel.XlPattern
Imports XlTickMark = Microsoft.Office.Interop.Excel.XlTickMark
Imports XlAxisCrosses = Microsoft.Office.Interop.Excel.XlAxisCrosses
Imports XlTickLabelPosition = Microsoft.Office.Interop.Excel.XlTickLabelPosition
Imports XlTrendlineType = Microsoft.Office.Interop.Excel.XlTrendlineType
Imports XlCategoryType = Microsoft.Office.Interop.Excel.XlCategoryType
Imports XlOrientation = Microsoft.Office.Interop.Excel.XlOrientation
Imports XlFontUnderlineStyle = Microsoft.Office.Interop.Excel.XlUnderlineStyle
Imports XlAxisGroup = Microsoft.Office.Interop.Excel.XlAxisGroup
Imports XlPivotFieldDataType = Microsoft.Office.Interop.Excel.XlPivotFieldDataType
Imports XlDataLabelPosition = Microsoft.Office.Interop.Excel.XlDataLabelPosition
Imports XlBarShape = Microsoft.Office.Interop.Graph.XlBarShape
Imports XlSheetType = Microsoft.Office.Interop.Excel.XlSheetType
Imports Microsoft.Office.Interop.Excel
Imports msGraph = Microsoft.Office.Interop.Graph

Namespace TurningPoint
Partial Public Class Charts2008

    ''' <summary>
    ''' Declared without a size, so the array is Nothing until it is allocated or assigned.
    ''' </summary>
    Private m_sDebug() As String

    ''' <summary>
    ''' Starts False, which is also the Boolean default.
    ''' </summary>
    Private m_bUpdate As Boolean = False

    Private firstTime As Boolean = True
    ''' <summary>
    ''' Starts at 0, so a zero value alone cannot tell an unset index from a real first index.
    ''' </summary>
    Private m_iLastIndex As Integer

End Class
End Namespace

' Stand-in for the third-party grid C1.Win.C1TrueDBGrid, built on the WinForms DataGridView.
' Small setting holders of the grid. Apart from GridStyle.WrapText they are kept as plain values.

Imports System.Drawing
Imports System.Drawing.Printing

Namespace C1.Win.C1TrueDBGrid

    ''' <summary>What the Tab key does in the grid (kept as a plain value).</summary>
    Public Enum TabActionEnum
        ControlNavigation = 0
        ColumnNavigation = 1
    End Enum

    ''' <summary>The style of the column headers.</summary>
    Public Class GridStyle
        Private ReadOnly m_owner As C1TrueDBGrid
        Private m_wrapText As Boolean

        Friend Sub New(owner As C1TrueDBGrid)
            m_owner = owner
        End Sub

        Public Property WrapText As Boolean
            Get
                Return m_wrapText
            End Get
            Set(value As Boolean)
                m_wrapText = value
                m_owner.ApplySettings()
            End Set
        End Property
    End Class

    ''' <summary>Print preview settings (plain values).</summary>
    Public Class PreviewInfo
        Public Property Location As Point
        Public Property Size As Size
        Public Property ZoomFactor As Double = 100
    End Class

    ''' <summary>Print settings (plain values); PageSettings may be Nothing.</summary>
    Public Class PrintInfo
        Public Property PageSettings As PageSettings
    End Class

End Namespace

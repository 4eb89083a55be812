' Stand-in for the CAD host's API, namespace Bricscad.Windows: windows and the palette set, a real
' floating window with one tab per palette.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Namespace Global.Bricscad.Windows
    <Flags>
    Public Enum DockSides
        None = 0
        Left = &H1000
        Right = &H2000
        Top = &H4000
        Bottom = &H8000
    End Enum

    ''' <summary>One tab of a palette set; its Name is the tab's title.</summary>
    Public Class Palette
        Private ReadOnly pPage As System.Windows.Forms.TabPage
        Friend Sub New(page As System.Windows.Forms.TabPage)
            pPage = page
        End Sub
        Public Property Name As String
            Get
                Return pPage.Text
            End Get
            Set(value As String)
                pPage.Text = value
            End Set
        End Property
    End Class

    Public Class PaletteSet
        Inherits Bricscad.Windows.Window
        Implements System.IDisposable
        Private ReadOnly pForm As New System.Windows.Forms.Form With {.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow,
                                                                      .ShowInTaskbar = False, .StartPosition = System.Windows.Forms.FormStartPosition.Manual}
        Private ReadOnly pTabs As New System.Windows.Forms.TabControl With {.Dock = System.Windows.Forms.DockStyle.Fill}
        Private ReadOnly pPalettes As New List(Of Palette)

        ''' <summary>
        ''' toolId is ignored. The host keeps the set's place and size between sessions under that
        ''' id; this stub keeps neither.
        ''' </summary>
        Public Sub New(name As String, toolId As Guid)
            pForm.Text = name
            pForm.Controls.Add(pTabs)
            ' Closing the window hides it, as the CAD program does with its palettes.
            AddHandler pForm.FormClosing, Sub(s, e)
                                              If e.CloseReason = System.Windows.Forms.CloseReason.UserClosing Then
                                                  e.Cancel = True
                                                  pForm.Hide()
                                              End If
                                          End Sub
        End Sub

        Public Function Add(name As String, control As System.Windows.Forms.Control) As Palette
            Dim page As New System.Windows.Forms.TabPage(name)
            control.Dock = System.Windows.Forms.DockStyle.Fill
            page.Controls.Add(control)
            pTabs.TabPages.Add(page)
            Dim p As New Palette(page)
            pPalettes.Add(p)
            Return p
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return pPalettes.Count
            End Get
        End Property

        Public Sub Activate(index As Integer)
            pTabs.SelectedIndex = index
        End Sub

        Public Property Visible As Boolean
            Get
                Return pForm.Visible
            End Get
            Set(value As Boolean)
                pForm.Visible = value
            End Set
        End Property

        ''' <summary>
        ''' Both dock properties are stored only. The form always floats and never docks, while the
        ''' host docks the set on these sides.
        ''' </summary>
        Public Property Dock As DockSides
        Public Property DockEnabled As DockSides = DockSides.Left Or DockSides.Right

        Public Overrides Property Location As System.Drawing.Point
            Get
                Return pForm.Location
            End Get
            Set(value As System.Drawing.Point)
                pForm.Location = value
            End Set
        End Property

        Public Overrides Property Size As System.Drawing.Size
            Get
                Return pForm.Size
            End Get
            Set(value As System.Drawing.Size)
                pForm.Size = value
            End Set
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Palette
            Get
                Return pPalettes(index)
            End Get
        End Property

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return pForm.IsDisposed
            End Get
        End Property

        Public Sub Close()
            pForm.Hide()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            pForm.Dispose()
        End Sub
    End Class

    Public Class Window
        Public Overridable Property Location As System.Drawing.Point
        Public Overridable Property Size As System.Drawing.Size
    End Class
End Namespace

' Header strip that collapses and expands the container it sits in. Clicking its button flips the
' expanded flag and calls ExpandCollapse, which also runs whenever Expanded or Fill is set. That
' routine docks and sizes the parent, swaps the expand/collapse image and changes the tab stops of
' the sibling controls. The first run records the parent's height in _expandedHeight, so the
' parent must already be at its full size by then. While the header has no parent, setting either
' property only stores the flag.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports Solrato.ExceptionManagement


Friend Class CollapsableHeader

    '-----------------------------------------------------------------------------
    '       CONSTRUCTOR 
    '-----------------------------------------------------------------------------
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The colours for each button state are set here because the button draws itself from
        ' these values. Hover and pressed backgrounds are lighter shades of the normal fill, while
        ' text and edge keep the same colour in every enabled state.
        Me._customButton.ForeColor = System.Drawing.Color.White
        Me._customButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(8, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._customButton.ForeColorMouseOver = Me._customButton.ForeColor
        Me._customButton.BackColorMouseOver = System.Windows.Forms.ControlPaint.Light(Me._customButton.BackColor)
        Me._customButton.ForeColorMouseDown = Me._customButton.ForeColor
        Me._customButton.BackColorMouseDown = System.Windows.Forms.ControlPaint.LightLight(Me._customButton.BackColor)
        Me._customButton.ForeColorDisabled = Color.DarkGray
        Me._customButton.BackColorDisabled = Color.White
        Me._customButton.EdgeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(4, Byte), Integer), CType(CType(135, Byte), Integer), CType(CType(225, Byte), Integer))
        Me._customButton.EdgeColorMouseOver = Me._customButton.EdgeColor
        Me._customButton.EdgeColorMouseDown = Me._customButton.EdgeColor
        Me._customButton.EdgeColorDisabled = Color.DarkGray
        Me._customButton.Font = New Font("Microsoft Sans Serif", 12!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))

    End Sub


    '-----------------------------------------------------------------------------
    '       Metod       Title
    '
    '       Desc        Setting the control title to the custombutton
    '
    '-----------------------------------------------------------------------------
    Public Property Title() As String
        Get
            ' The title lives only in the button's own text, so the header keeps no copy of it.
            Return Me._customButton.Text
        End Get
        Set(ByVal value As String)
            Me._customButton.Text = value
        End Set
    End Property


    '-----------------
    ' control height
    '-----------------
    Private _expandedHeight As Integer = -1

    '-----------------
    ' control with full on Top of the parent.
    '-----------------
    Private _fill As Boolean
  
    '-----------------------------------------------------------------------------
    '       Metod       Fill
    '
    '       Desc        Setting on getting the control full or not, when is not Full
    '                   currently on top.
    '
    '-----------------------------------------------------------------------------
    Public Property Fill() As Boolean
        Get
            Return _fill
        End Get
        Set(ByVal value As Boolean)
            ' Setting Fill reapplies the layout at once instead of waiting for the next click.
            _fill = value
            ExpandCollapse()
        End Set
    End Property

    '-----------------
    '           Control state
    '
    '           TRUE  Is expanded
    '           FALSE Is collapsed
    '-----------------
    Private _expanded As Boolean = True

    '-----------------------------------------------------------------------------
    '       Metod       Expanded
    '
    '       Desc        Setting or getting whether the control is expanded.
    '
    '-----------------------------------------------------------------------------
    Public Property Expanded() As Boolean
        Get
            Return _expanded
        End Get
        Set(ByVal value As Boolean)
            ' Like Fill, the new state is applied immediately through ExpandCollapse.
            _expanded = value
            ExpandCollapse()
        End Set
    End Property


    '-----------------------------------------------------------------------------
    '       Metod       ExpandCollapse
    '
    '-----------------------------------------------------------------------------
    Private Sub ExpandCollapse()

        If Not Me.Parent Is Nothing Then

            ' -1 marks the full height as not yet recorded. It is captured once from the parent
            ' and reused on every later non-Fill expand, so a later resize of the parent is not
            ' remembered.
            If Me._expandedHeight < 0 Then
                Me._expandedHeight = Me.Parent.Height
            End If


            'TEMPLATE:      If Exspanded is TRUE (Control is open) then 
            If Me._expanded Then
                'TEMPLATE:  if there is FULL 
                If Me.Fill Then
                    ' With Fill, the parent takes the remaining space of its container, and the
                    ' recorded height is not used.
                    Me.Parent.Dock = DockStyle.Fill
                Else
                    Me.Parent.Dock = DockStyle.Top
                    Me.Parent.Height = Me._expandedHeight
                End If

                Me._customButton.Image = My.Resources.Resources.Collapse
            Else
                Me.Parent.Dock = DockStyle.Top
                ' When collapsed, the parent keeps only room for the header plus 4 pixels, so a
                ' header 30 pixels high leaves a 34-pixel parent.
                Me.Parent.Height = Me.Height + 4
                Me._customButton.Image = My.Resources.Resources.Expand
            End If

            ' Sibling controls hidden by collapsing are taken out of the tab order so keyboard
            ' focus cannot land on them. The header itself keeps its tab stop.
            For Each ctrl As Control In Me.Parent.Controls
                If ctrl IsNot Me Then
                    ctrl.TabStop = Me._expanded
                End If
            Next
        End If
    End Sub

    '------------------------
    ' click handler
    '------------------------
    Private Sub ClickHandler(ByVal sender As Object, ByVal e As System.EventArgs) Handles _customButton.Click, _customButton.DoubleClick

        Try

            ' Click and DoubleClick both toggle, and each flips the state once. Errors are shown
            ' in a dialog owned by the containing form instead of escaping the event.
            Me._expanded = Not (Me._expanded)
            ExpandCollapse()

        Catch exp As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), exp)
        End Try
    End Sub

End Class

' Fits a form and its grids to the primary screen size. ResizeForm and ReduceForm compute width
' and height ratios between the screen and the design size and scale the form's layout with
' Form.Scale. They then walk the control tree through ResizeControlStore, multiplying each font
' size by the height ratio kept in a field that the recursion reads. ResizeGrid and ResizeGridView
' scale the column widths of the shared grids mGrd and mGrdView by screen width over mWidht.
Imports System
Imports Microsoft.Win32
Imports System.Data.SqlClient

Namespace JalnoLor
Public Class claseResizeForm

    ''' <summary>
    ''' Set by ResizeForm or ReduceForm and read by ResizeControlStore, so the recursion depends on
    ''' one of them running first.
    ''' </summary>
    Private f_HeightRatio As Single = 0
    Private f_WidthRatio As Single = 0

    Dim intI As Integer
    Dim intC As Integer
    Dim intR As Integer
    Dim intW As Integer

    Public Sub ResizeForm(ByVal ObjForm As Form, _
                      ByVal DesignerWidth As Integer, _
                      ByVal DesignerHeight As Integer)

        Dim actualX, actualy As Integer
        actualX = DesignerWidth
        actualy = DesignerHeight
        Dim j As Control
        actualX = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
        actualy = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
        ' A form designed at 1024x768 on a 1920x1080 screen gives ratios 1.875 and 1.40625, so an
        ' 8.25 pt font becomes about 11.6 pt.
        f_WidthRatio = actualX / DesignerWidth
        f_HeightRatio = actualy / DesignerHeight
        ' With AutoScaleMode None, the form's automatic font or DPI scaling does not change sizes
        ' on top of the explicit Scale call.
        ObjForm.AutoScaleMode = AutoScaleMode.None
        ObjForm.Scale(New SizeF(f_WidthRatio, f_HeightRatio))

        For Each j In ObjForm.Controls
            If j.HasChildren Then
                ResizeControlStore(j)
            Else
                ' Fonts use only the height ratio, so text scales the same way whatever the width
                ' ratio is.
                j.Font = New Font(j.Font.FontFamily, j.Font.Size * f_HeightRatio, j.Font.Style, j.Font.Unit, 0)
            End If
        Next
        ObjForm.Font = New Font(ObjForm.Font.FontFamily, ObjForm.Font.Size * f_HeightRatio, ObjForm.Font.Style, ObjForm.Font.Unit, 0)

    End Sub

    ''' <summary>
    ''' Sets the font of each leaf control, then of the container itself, so nested containers at
    ''' any depth are covered; each visited control's font is multiplied by f_HeightRatio once.
    ''' </summary>
    Private Sub ResizeControlStore(ByVal objCtl As Control)

        Dim ctl As Control
        If objCtl.HasChildren = True Then
            For Each ctl In objCtl.Controls
                If ctl.HasChildren Then
                    ResizeControlStore(ctl)
                Else
                    ctl.Font = New Font(ctl.Font.FontFamily, ctl.Font.Size * f_HeightRatio, ctl.Font.Style, ctl.Font.Unit, 0)
                End If
            Next
            objCtl.Font = New Font(objCtl.Font.FontFamily, objCtl.Font.Size * f_HeightRatio, objCtl.Font.Style, objCtl.Font.Unit, 0)
        Else
            objCtl.Font = New Font(objCtl.Font.FontFamily, objCtl.Font.Size * f_HeightRatio, objCtl.Font.Style, objCtl.Font.Unit, 0)

        End If

    End Sub

    Public Sub ReduceForm(ByVal ObjForm As Form, _
                      ByVal DesignerWidth As Integer, _
                      ByVal DesignerHeight As Integer)

        Dim actualX, actualy As Integer
        actualX = DesignerWidth
        actualy = DesignerHeight
        Dim j As Control
        actualX = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
        actualy = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
        ' These ratios are the inverse of ResizeForm's: a 1920x1080 design shown on 1024x768 gives
        ' about 0.53 and 0.71.
        f_WidthRatio = DesignerWidth / actualX
        f_HeightRatio = DesignerHeight / actualy
        ObjForm.AutoScaleMode = AutoScaleMode.None
        ObjForm.Scale(New SizeF(f_WidthRatio, f_HeightRatio))

        For Each j In ObjForm.Controls
            If j.HasChildren Then
                ResizeControlStore(j)
            Else
                j.Font = New Font(j.Font.FontFamily, j.Font.Size * f_HeightRatio, j.Font.Style, j.Font.Unit, 0)
            End If
        Next
        ObjForm.Font = New Font(ObjForm.Font.FontFamily, ObjForm.Font.Size * f_HeightRatio, ObjForm.Font.Style, ObjForm.Font.Unit, 0)

    End Sub

    Public Sub ResizeGrid()

        intW = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
        ' Only the first table style is resized, and the grid must have one or the index throws.
        intC = mGrd.TableStyles(0).GridColumnStyles.Count
        For Me.intI = 0 To intC - 1
            intR = mGrd.TableStyles(0).GridColumnStyles(intI).Width
            ' The product is rounded into the Integer width: 100 with mWidht 1024 on a 1280-wide
            ' screen becomes 125.
            mGrd.TableStyles(0).GridColumnStyles(intI).Width = intR * (intW / mWidht)
        Next

    End Sub

    Public Sub ResizeGridView()

        intW = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
        intC = mGrdView.ColumnCount
        For Me.intI = 0 To intC - 1
            intR = mGrdView.Columns(intI).Width
            ' Applies the same width scaling to the DataGridView, one column at a time.
            mGrdView.Columns(intI).Width = intR * (intW / mWidht)
        Next

    End Sub

End Class
End Namespace

''' <summary>
''' Draws a progress bar on frmECL's picBoxPercent box, filling a red or green strip whose width is
''' the fraction iValue over iMaximum of the box width.
''' </summary>
Module PercentUpdate

  Public Sub UpdatePercentBar(iValue As Long, iMaximum As Long, qRedGreen As Boolean, _
     frmUpdate As Object, Optional zStr As String = "")

    Dim G As Graphics = frmECL.picBoxPercent.CreateGraphics
    Dim nHeight As Integer
    Dim nWidth As Integer
    Dim MyBrush As Brush
    Dim MyRect As Rectangle
    Dim isw As Integer

    nWidth = frmECL.picBoxPercent.ClientRectangle.Width()
    nHeight = frmECL.picBoxPercent.ClientRectangle.Height()

    If qRedGreen Then
      MyBrush = Brushes.Red
    Else
      MyBrush = Brushes.Green
    End If

    ' Draw a filled rectangle on Graphics surface g.
    'Depends on the increment calculated here
    isw = CInt(iValue / iMaximum * nWidth)

    ' Example: iValue 25, iMaximum 100 and width 200 give isw 50, while a zero result draws
    ' nothing and leaves the earlier bar.
    If isw > 0 Then
      ' Painting the whole box first erases a longer bar left by an earlier call.
      MyRect = New Rectangle(0, 0, nWidth, nHeight)
      G.FillRectangle(Brushes.AliceBlue, MyRect)
      MyRect = New Rectangle(0, 0, isw, nHeight)
      G.FillRectangle(MyBrush, MyRect)
    End If

    ' Each call disposes the Graphics it created.
    G.Dispose()
    Exit Sub
ErrHandler:
    Call DataImporterDebug("DEBUG", ErrorToString() & " in PercentUpdate - UpdatePercentBar", True)
    Resume Next

  End Sub
End Module

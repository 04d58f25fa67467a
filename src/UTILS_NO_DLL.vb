' Paints gradient backgrounds for forms and opens a file with its associated program. TopGradient
' shades a header strip from top to bottom, and BackGradient shades a panel from left to right.
' Each one fills two mirrored bands using the colour pairs in PUBLIC_NO_DLL, adds a cyan border
' and draws into the Graphics of the caller's Paint event. The launcher opens the path held in
' PUBLIC_DEFS.ProjArchiv.
Option Strict On
Option Explicit On
Imports PELNEDOR.PUBLIC_DEFS
Imports PELNEDOR.PUBLIC_NO_DLL
Imports System.Drawing.Drawing2D

Module UTILS_NO_DLL


  Sub TopGradient(ByVal e As PaintEventArgs, ByVal H As Integer, ByVal W As Integer, Optional ByVal AddTitle As Boolean = False)

    Dim g As Graphics = e.Graphics
    Dim c1 As Color = PUBLIC_NO_DLL.top_c1
    Dim c2 As Color = PUBLIC_NO_DLL.top_c2

    ' CInt rounds halves to even, so H = 41 gives mid = 20; the two bands overlap by 2*d pixels so
    ' no seam shows between them.
    Dim mid As Integer = CInt(H / 2)
    Dim d As Integer = 1

    Dim p1 As New Point(0, mid - d)
    Dim p2 As New Point(0, H)
    Dim lgb As LinearGradientBrush = New LinearGradientBrush(p1, p2, c2, c1)

    ' For H = 40 this lower band runs from y 19 to 40, shading c2 to c1; the upper band drawn next
    ' covers y 0 to 20, shading c1 to c2, so both edges are c1 and the middle is c2.
    Dim r As Rectangle = New Rectangle(0, mid - d, W, mid + d)
    g.FillRectangle(lgb, r)
    lgb.Dispose()

    p1 = New Point(0, 0)
    p2 = New Point(0, mid + d)
    lgb = New LinearGradientBrush(p1, p2, c1, c2)

    r = New Rectangle(0, 0, W, mid + d)
    g.FillRectangle(lgb, r)
    lgb.Dispose()

    ' Width and height minus one keep the 1-pixel border inside the painted area.
    r = New Rectangle(0, 0, W - 1, H - 1)
    Dim pen As Pen = New Pen(Color.Cyan, 1)
    g.DrawRectangle(pen, r)
    pen.Dispose()

    If AddTitle Then

      Dim s As String = My.Application.Info.Title & " Version: " & PUBLIC_DEFS.ShownProgramVersion 'versione
      Dim f As Font = New Font("Arial", 12)
      Dim b As SolidBrush = New SolidBrush(Color.White)

      ' Centres the text vertically using the font height; x is fixed at 40.
      Dim yy As Single = CSng((H - f.Height) / 2)   'al centro!
      Dim pt As New PointF(40, yy)
      g.DrawString(s, f, b, pt)
      f.Dispose()
      b.Dispose()

    End If


  End Sub '1 TopGradient

  Sub BackGradient(ByVal e As PaintEventArgs, ByVal H As Integer, ByVal W As Integer)

    Dim c1 As Color = PUBLIC_NO_DLL.back_c1
    Dim c2 As Color = PUBLIC_NO_DLL.back_c2

    Dim g As Graphics = e.Graphics
    ' Same mirrored scheme across the width: for W = 200 the right band starts at x 99, and the
    ' left band is 101 wide and ends at x 100.
    Dim p1 As New Point(CInt(W / 2 - 1), 0)
    Dim p2 As New Point(W, 0)
    Dim lgb As LinearGradientBrush = New LinearGradientBrush(p1, p2, c2, c1)  '1 

    Dim r As Rectangle = New Rectangle(CInt(W / 2 - 1), 0, CInt(W / 2 + 1), H)
    g.FillRectangle(lgb, r)

    lgb.Dispose()
    p1 = New Point(0, 0)   '2
    p2 = New Point(CInt(W / 2 + 1), 0)
    lgb = New LinearGradientBrush(p1, p2, c1, c2)

    r = New Rectangle(0, 0, CInt(W / 2 + 1), H)
    g.FillRectangle(lgb, r)
    lgb.Dispose()

    r = New Rectangle(0, 0, W - 1, H - 1)
    Dim pen As Pen = New Pen(Color.Cyan, 1)
    g.DrawRectangle(pen, r)
    pen.Dispose()


  End Sub '1 BackGradient

  Sub OPEN_APPLICATION_TO_SHOW_FILE(ByVal FileExtension As String)

    Dim P As New Process

    ' DoEvents lets pending repaints run before and after the launch.
    System.Windows.Forms.Application.DoEvents()
    P.StartInfo = New ProcessStartInfo(PUBLIC_DEFS.ProjArchiv)


    System.Windows.Forms.Application.DoEvents()
    ' WITH NO VIEWER FOR THE TYPE (UNDER MONO: NO XDG-OPEN) THE FILE STAYS AS WRITTEN.
    Try
      ' Any failure to start is swallowed, so the caller gets no error and no message.
      P.Start()
      P.Dispose()
    Catch ex As Exception
    End Try
    System.Windows.Forms.Application.DoEvents()

  End Sub

End Module

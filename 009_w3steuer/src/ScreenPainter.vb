' Paints a fixed-layout ski and snow report from a single DataTable row onto a Graphics surface
' supplied by the caller. The constructor wraps the table in a WetterDataReader and finds the
' executable's folder, which is the base for every image path. Callers draw in three steps
' (background, condition icons, then text), so each layer lands on top of the one before. Icon
' rows and text rows use the same y values (46, 80, 118, 152), which puts each condition icon
' beside its text, so moving one means moving the other.
Option Explicit On 

Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Reflection

Public Class ScreenPainter

    ''' <summary>
    ''' The caller owns this surface; the class draws on it but never disposes it.
    ''' </summary>
    Private g As System.Drawing.Graphics
    ''' <summary>
    ''' Holds the assembly folder ending in a directory separator, and resource paths are appended
    ''' to it by plain string concatenation.
    ''' </summary>
    Private pfad As String
    Private wdr As WetterDataReader

    Public Sub New(ByVal graph As System.Drawing.Graphics, ByVal udt As DataTable)
        g = graph
        wdr = New WetterDataReader(udt)
        pfad = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        ' Without this separator, the concatenation would join the folder name directly onto
        ' "static".
        pfad = pfad & Path.DirectorySeparatorChar
    End Sub

    Public Sub ZeichneBackground()
        ' Any failure, such as a missing or unreadable back.png, is swallowed, so the surface is
        ' left without a background instead of the paint being aborted.
        Try
            Dim backg As Bitmap
            backg = New Bitmap(pfad & Path.Combine("static", "snowd", "back.png"))
            g.DrawImage(backg, 0, 0)
            backg.Dispose()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other two drawing methods, this one has no Try, so a missing icon file or an
    ''' unexpected data value raises its exception to the caller.
    ''' </summary>
    Public Sub ZeichneIcons()
        Dim pathIcons As String = pfad & Path.Combine("static", "snowd") & Path.DirectorySeparatorChar
        ' This is the left edge of the icon column, placed between the label column at x=33 and
        ' the value column at x=150 that ZeichneInfos uses.
        Dim start As Integer = 120
        Dim iconBild As Bitmap

        ' The file name is the helper's result for the condition value plus ".png", looked up in
        ' static/snowd. The snow icon is drawn one pixel to the right of the others.
        iconBild = New Bitmap(pathIcons & helper.getSnowCondFile(wdr.getDaten("snow_cond")) & ".png")
        g.DrawImage(iconBild, start + 1, 46)
        iconBild.Dispose()

        iconBild = New Bitmap(pathIcons & helper.getRunsCondFile(wdr.getDaten("runs_cond")) & ".png")
        g.DrawImage(iconBild, start, 80)
        iconBild.Dispose()
        ' Skating and classic trails reuse the run-condition mapping, so they share one icon set
        ' with the runs.
        iconBild = New Bitmap(pathIcons & helper.getRunsCondFile(wdr.getDaten("loipen_skating_cond")) & ".png")

        g.DrawImage(iconBild, start, 118)
        iconBild.Dispose()
        iconBild = New Bitmap(pathIcons & helper.getRunsCondFile(wdr.getDaten("loipen_classic_cond")) & ".png")
        g.DrawImage(iconBild, start, 152)
        iconBild.Dispose()
    End Sub

    Public Sub ZeichneInfos()
        Dim fontcolor As SolidBrush = New SolidBrush(Color.Black)
        Dim f As Font
        Dim indent, indent_value, height As Integer
        ' All drawing below shares this one handler. The first exception, for example a missing
        ' column or a DBNull value that CStr cannot convert, stops drawing and writes an error
        ' banner at the top; any text already drawn stays on the surface.
        Try

#Region "Schrift Kopfzeile"
            ' The header row shows the region name, taken from the table's name, in a larger bold
            ' font at (6, 2).
            indent = 6
            height = 2
            f = New Font(FontFamily.GenericSerif, 8.5, FontStyle.Bold)
            g.DrawString(wdr.getSkiRegion(), f, fontcolor, indent, height)
#End Region

            ' Two columns follow: labels and amounts at x=33, and condition texts and yes/no flags
            ' at x=150.
            indent = 33
            indent_value = 150
            height = 18
            f = New Font(FontFamily.GenericSerif, 7, FontStyle.Regular)
            g.DrawString(helper.getAnzeigeDateSnow(wdr.getDaten("update_date_local")), f, fontcolor, indent, height)


            f = New Font(FontFamily.GenericSerif, 7, FontStyle.Regular)
            g.DrawString("Offen: " & wdr.getDaten("lifts_open") & " (" & wdr.getDaten("lifts_total") & ")", f, fontcolor, indent_value, height)

            height = 33
            f = New Font(FontFamily.GenericSerif, 7, FontStyle.Regular)
            ' Only the exact string "1" counts as yes; "0", "true" or an empty value all print
            ' "nein".
            If wdr.getDaten("glacier") = "1" Then
                g.DrawString("ja", f, fontcolor, indent_value, height)
            Else
                g.DrawString("nein", f, fontcolor, indent_value, height)
            End If

            height = 46
            f = New Font(FontFamily.GenericSerif, 7, FontStyle.Regular)
            g.DrawString(helper.textVerbessern(wdr.getDaten("snow_cond")), f, fontcolor, indent_value, height)

            ' The height goes back up to 34 because this block fills the left column, next to the
            ' glacier flag at y=33.
            height = 34
            f = New Font(FontFamily.GenericSerif, 7, FontStyle.Regular)
            g.DrawString("Berg: " & wdr.getDaten("snowheight_mountain") & "cm", f, fontcolor, indent, height)

            height = 46
            f = New Font(FontFamily.GenericSerif, 7, FontStyle.Regular)
            g.DrawString("Tal: " & wdr.getDaten("snowheight_valley") & "cm", f, fontcolor, indent, height)


            height = 60
            f = New Font(FontFamily.GenericSerif, 7, FontStyle.Regular)
            g.DrawString(helper.getAnzeigeDateSnow(wdr.getDaten("snow_lastfall")), f, fontcolor, indent, height)

            height = 80
            f = New Font(FontFamily.GenericSerif, 7, FontStyle.Regular)
            g.DrawString("Gesamt: " & wdr.getDaten("runs_km_total") & "km", f, fontcolor, indent, height)

            height = 80
            f = New Font(FontFamily.GenericSerif, 7, FontStyle.Regular)
            g.DrawString(helper.textVerbessern(wdr.getDaten("runs_cond")), f, fontcolor, indent_value, height)


            height = 92
            f = New Font(FontFamily.GenericSerif, 7, FontStyle.Regular)
            g.DrawString("Offen: " & wdr.getDaten("runs_km_open") & "km", f, fontcolor, indent, height)

            height = 98
            f = New Font(FontFamily.GenericSerif, 7, FontStyle.Regular)
            If wdr.getDaten("runs_valley") = "1" Then
                g.DrawString("ja", f, fontcolor, indent_value, height)
            Else
                g.DrawString("nein", f, fontcolor, indent_value, height)
            End If
#Region "Loipe Skating"
            height = 118
            f = New Font(FontFamily.GenericSerif, 7, FontStyle.Regular)
            g.DrawString("Gesamt: " & wdr.getDaten("loipen_skating_km_total") & "km", f, fontcolor, indent, height)

            height = 118
            f = New Font(FontFamily.GenericSerif, 7, FontStyle.Regular)
            g.DrawString(helper.textVerbessern(wdr.getDaten("loipen_skating_cond")), f, fontcolor, indent_value, height)

            height = 130
            f = New Font(FontFamily.GenericSerif, 7, FontStyle.Regular)
            g.DrawString("Offen: " & wdr.getDaten("loipen_skating_km_open") & "km", f, fontcolor, indent, height)
#End Region
#Region "Loipe Klassisch"
            height = 152
            f = New Font(FontFamily.GenericSerif, 7, FontStyle.Regular)
            g.DrawString("Gesamt: " & wdr.getDaten("loipen_classic_km_total") & "km", f, fontcolor, indent, height)

            height = 152
            f = New Font(FontFamily.GenericSerif, 7, FontStyle.Regular)
            g.DrawString(helper.textVerbessern(wdr.getDaten("loipen_classic_cond")), f, fontcolor, indent_value, height)

            height = 164
            f = New Font(FontFamily.GenericSerif, 7, FontStyle.Regular)
            g.DrawString("Offen: " & wdr.getDaten("loipen_classic_km_open") & "km", f, fontcolor, indent, height)

#End Region

#Region "Snowpark"
            height = 185
            f = New Font(FontFamily.GenericSerif, 7, FontStyle.Regular)
            ' In the snowpark section, parks and halfpipes go in the left column and boardercross
            ' in the right; these counts have no unit suffix.
            g.DrawString("Gesamt: " & wdr.getDaten("snowboard_parks_total"), f, fontcolor, indent, height)

            height = 185
            f = New Font(FontFamily.GenericSerif, 7, FontStyle.Regular)
            g.DrawString("Gesamt: " & wdr.getDaten("snowboard_boardercross_total"), f, fontcolor, indent_value, height)

            height = 197
            f = New Font(FontFamily.GenericSerif, 7, FontStyle.Regular)
            g.DrawString("Offen: " & wdr.getDaten("snowboard_parks_open"), f, fontcolor, indent, height)
            f = New Font(FontFamily.GenericSerif, 7, FontStyle.Regular)
            g.DrawString("Offen: " & wdr.getDaten("snowboard_boardercross_open"), f, fontcolor, indent_value, height)

            height = 212
            f = New Font(FontFamily.GenericSerif, 7, FontStyle.Regular)
            g.DrawString("Gesamt: " & wdr.getDaten("snowboard_halfpipes_total"), f, fontcolor, indent, height)

            height = 224
            f = New Font(FontFamily.GenericSerif, 7, FontStyle.Regular)
            g.DrawString("Offen: " & wdr.getDaten("snowboard_halfpipes_open"), f, fontcolor, indent, height)
#End Region
        Catch ex As Exception
            ' The banner is drawn at (10, 2) in 9pt bold, so it overlaps the region header row.
            indent = 10
            height = 2
            f = New Font(FontFamily.GenericSerif, 9, FontStyle.Bold)
            g.DrawString("FEHLER BEIM DARSTELLEN", f, fontcolor, indent, height)
        End Try

    End Sub

End Class

' Registers the modal AutoCAD command AECK_RTDIM, which calls SolneviaAddRotateDimension seven
' times with fixed point triples and then shows either a success or an error message. The same
' three Point3d variables are reused, so each triple is reassigned before its call. The status
' integer nErr is passed to every call and is read only once, at the end.
Option Compare Text

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports IxveNia.SolneviaLibrary
Imports IxveNia.CADLibrary
Imports IxveNia.RIALibrary


Namespace Valdaria

Partial Public Class CommandClass

    '---------------------------------------------------------------------------
    <CommandMethod("ADDS", "AECK_RTDIM", CommandFlags.Modal)> _
    Public Sub AECK_RTDIM()
        ' This is for reference purpose only.

        Dim nErr As Integer

        ' First triple: spt lies 1500 units right of cpt and tpt lies 1000 units above cpt. The
        ' next four triples repeat these offsets at other origins, such as (1000, 11000) and
        ' (11000, 1000).
        Dim cpt As New Point3d(1000.0, 1000.0, 0.0)
        Dim spt As New Point3d(2500.0, 1000.0, 0)
        Dim tpt As New Point3d(1000.0, 2000.0, 0.0)

        ' Add RotateDimension.
        SolneviaAddRotateDimension(cpt, spt, tpt, -1.0, "", "", 0, "", Nothing, "", 1.0, -1, -1, False, False, nErr)

        cpt = New Point3d(1000.0, 11000.0, 0.0)
        spt = New Point3d(2500.0, 11000.0, 0)
        tpt = New Point3d(1000.0, 12000.0, 0.0)

        ' Add RotateDimension.
        SolneviaAddRotateDimension(cpt, spt, tpt, -1.0, "", "", 0, "", Nothing, "", 1.0, -1, -1, False, False, nErr)

        cpt = New Point3d(11000.0, 1000.0, 0.0)
        spt = New Point3d(12500.0, 1000.0, 0)
        tpt = New Point3d(11000.0, 2000.0, 0.0)

        ' Add RotateDimension.
        SolneviaAddRotateDimension(cpt, spt, tpt, -1.0, "", "", 0, "", Nothing, "", 1.0, -1, -1, False, False, nErr)

        cpt = New Point3d(16000.0, 11000.0, 0.0)
        spt = New Point3d(17500.0, 11000.0, 0)
        tpt = New Point3d(16000.0, 12000.0, 0.0)

        ' Add RotateDimension.
        SolneviaAddRotateDimension(cpt, spt, tpt, -1.0, "", "", 0, "", Nothing, "", 1.0, -1, -1, False, False, nErr)

        cpt = New Point3d(1000.0, 16000.0, 0.0)
        spt = New Point3d(2500.0, 16000.0, 0)
        tpt = New Point3d(1000.0, 17000.0, 0.0)

        ' Add RotateDimension.
        SolneviaAddRotateDimension(cpt, spt, tpt, -1.0, "", "", 0, "", Nothing, "", 1.0, -1, -1, False, False, nErr)

        ' The last two triples use other offsets: spt is 500 above cpt and tpt is 2000 left of
        ' spt. Their seventh argument is π/2 instead of 0. Here spt equals the first triple's cpt,
        ' and the next triple's spt equals (1000, 16000), the fifth triple's cpt.
        cpt = New Point3d(1000.0, 500.0, 0.0)
        spt = New Point3d(1000.0, 1000, 0)
        tpt = New Point3d(-1000.0, 1000.0, 0.0)

        ' Add RotateDimension.
        SolneviaAddRotateDimension(cpt, spt, tpt, -1.0, "", "", Math.PI / 2.0, "", Nothing, "", 1.0, -1, -1, False, False, nErr)

        cpt = New Point3d(1000.0, 15500.0, 0.0)
        spt = New Point3d(1000.0, 16000, 0)
        tpt = New Point3d(-1000.0, 16000.0, 0.0)

        ' Add RotateDimension.
        SolneviaAddRotateDimension(cpt, spt, tpt, -1.0, "", "", Math.PI / 2.0, "", Nothing, "", 1.0, -1, -1, False, False, nErr)

        ' The message is chosen from nErr as it stands after the seventh call, with zero taken as
        ' success.
        If nErr = 0 Then
            SolneviaAcadMessage("AECK_RTDIM: add RotateDimension.")
        Else
            SolneviaErrMessage("AECK_RTDIM: RotateDimension error.")
        End If
    End Sub

End Class

End Namespace

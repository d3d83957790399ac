' Stand-in of the CAD host's managed API (Database.ReadDwgFile / SaveAs), a plain replacement written for
' building and running the plug-in without the host; not the vendor's code. Drawings are kept in a plain text
' form of their own, not the vendor's file format: one record a line, fields separated by ";", numbers with a
' decimal point, angles in degrees, points "x,y", polyline vertices "x,y[,bulge]" separated by blanks:
'   LAYER;name;colour[;flags O=off F=frozen L=locked]   REGAPP;name   STYLE;name
'   BLOCK;name;x,y  ... ENDBLOCK        LAYOUT;name ... ENDLAYOUT     (otherwise entities go to model space)
'   PLINE;layer;colour;closed 0/1;vertices           LINE;layer;colour;x,y;x,y
'   CIRCLE;layer;colour;x,y;radius                    ARC;layer;colour;x,y;radius;start;end
'   TEXT;layer;colour;x,y;height;rotation;text        MTEXT;layer;colour;x,y;height;text
'   ATTDEF;layer;colour;tag;x,y;height;default        INSERT;layer;colour;block;x,y;scale;rotation;TAG=value|TAG=value
'   HATCH;layer;colour;pattern;vertices|vertices      XDATA;app;code=value|code=value   (extended data of the entity before)
'   VIEWPORT;layer;colour;cx,cy;width;height;vx,vy;viewheight   (centre and size on the sheet; model space view centre and
'   height; a layout's overall paper viewport is made by the stand-in itself and not written)
' colour is a palette index or BYLAYER/BYBLOCK; lines starting with # are comments.
Imports System.Globalization
Imports System.IO
Imports Teigha.Geometry
Imports Teigha.Colors
Imports Teigha.Runtime

Namespace Teigha.DatabaseServices

    Partial Public Class Database

        Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

        Public Sub ReadDwgFile(fileName As String, shareOption As FileShare, allowCPConversion As Boolean, password As String)
            ReadDrawing(fileName)
        End Sub

        Public Sub ReadDwgFile(fileName As String, mode As FileOpenMode, allowCPConversion As Boolean, password As String)
            ReadDrawing(fileName)
        End Sub

        Public Sub SaveAs(fileName As String, version As DwgVersion)
            WriteDrawing(fileName)
        End Sub

        Public Sub SaveAs(fileName As String, bakAndRename As Boolean, version As DwgVersion, security As Object)
            WriteDrawing(fileName)
        End Sub

        Private Shared Function D(s As String) As Double
            Return Double.Parse(s.Trim(), Inv)
        End Function
        Private Shared Function P2(s As String) As Point2d
            Dim a = s.Split(","c)
            Return New Point2d(D(a(0)), D(a(1)))
        End Function
        Private Shared Function P3(s As String) As Point3d
            Dim a = s.Split(","c)
            Return New Point3d(D(a(0)), D(a(1)), If(a.Length > 2, D(a(2)), 0))
        End Function
        Private Shared Function Col(s As String) As Color
            Select Case s.Trim().ToUpperInvariant()
                Case "", "BYLAYER" : Return Color.FromColorIndex(ColorMethod.ByLayer, 256)
                Case "BYBLOCK" : Return Color.FromColorIndex(ColorMethod.ByBlock, 0)
                Case Else : Return Color.FromColorIndex(ColorMethod.ByAci, Short.Parse(s.Trim(), Inv))
            End Select
        End Function
        Private Shared Function ColText(c As Color) As String
            If c.IsByLayer Then Return "BYLAYER"
            If c.IsByBlock Then Return "BYBLOCK"
            Return c.ColorIndex.ToString(Inv)
        End Function
        Private Shared Function Deg(rad As Double) As String
            Return (rad * 180 / Math.PI).ToString("R", Inv)
        End Function
        Private Shared Function N(v As Double) As String
            Return v.ToString("R", Inv)
        End Function
        Private Shared Function PT(p As Point2d) As String
            Return N(p.X) & "," & N(p.Y)
        End Function
        Private Shared Function PT(p As Point3d) As String
            Return N(p.X) & "," & N(p.Y) & If(p.Z <> 0, "," & N(p.Z), "")
        End Function

        Private Function EnsureLayer(name As String) As String
            If Not LayerTableInternal.Has(name) Then LayerTableInternal.Add(New LayerTableRecord() With {.Name = name})
            Return name
        End Function

        Private Sub ReadDrawing(fileName As String)
            If Not File.Exists(fileName) Then Throw New Teigha.Runtime.Exception(ErrorStatus.FileNotFound, fileName)
            Dim ms = CType(BlockTableInternal(BlockTableRecord.ModelSpace).Obj, BlockTableRecord)
            Dim target = ms
            Dim last As Entity = Nothing
            Dim lineNo = 0
            For Each raw In File.ReadAllLines(fileName)
                lineNo += 1
                Dim line = raw.Trim()
                If line.Length = 0 OrElse line.StartsWith("#") Then Continue For
                Dim f = line.Split(";"c)
                Dim rest = Function(i As Integer) String.Join(";", f.Skip(i))
                Try
                    Dim ent As Entity = Nothing
                    Select Case f(0).Trim().ToUpperInvariant()
                        Case "LAYER"
                            EnsureLayer(f(1))
                            Dim l = CType(LayerTableInternal(f(1)).Obj, LayerTableRecord)
                            If f.Length > 2 AndAlso f(2).Trim() <> "" Then l.Color = Col(f(2))
                            Dim flags = If(f.Length > 3, f(3).ToUpperInvariant(), "")
                            l.IsOff = flags.Contains("O") : l.IsFrozen = flags.Contains("F") : l.IsLocked = flags.Contains("L")
                        Case "REGAPP"
                            If Not RegAppTableInternal.Has(f(1)) Then RegAppTableInternal.Add(New RegAppTableRecord() With {.Name = f(1)})
                        Case "STYLE"
                            If Not TextStyleTableInternal.Has(f(1)) Then TextStyleTableInternal.Add(New TextStyleTableRecord() With {.Name = f(1)})
                        Case "BLOCK"
                            Dim b As BlockTableRecord
                            If BlockTableInternal.Has(f(1)) Then
                                b = CType(BlockTableInternal(f(1)).Obj, BlockTableRecord)
                            Else
                                b = New BlockTableRecord() With {.Name = f(1)}
                                BlockTableInternal.Add(b)
                            End If
                            If f.Length > 2 Then b.Origin = P3(f(2))
                            target = b
                        Case "LAYOUT"
                            Dim lm = New LayoutManagerAccess(Me)
                            target = lm.PaperBlock(f(1))
                        Case "ENDBLOCK", "ENDLAYOUT"
                            target = ms
                        Case "PLINE"
                            Dim pl As New Polyline()
                            AddVertices(pl, f(4))
                            pl.Closed = f(3).Trim() = "1"
                            ent = pl
                        Case "LINE"
                            ent = New Line(P3(f(3)), P3(f(4)))
                        Case "CIRCLE"
                            ent = New Circle(P3(f(3)), Vector3d.ZAxis, D(f(4)))
                        Case "ARC"
                            ent = New Arc(P3(f(3)), D(f(4)), D(f(5)) * Math.PI / 180, D(f(6)) * Math.PI / 180)
                        Case "TEXT"
                            ent = New DBText() With {.Position = P3(f(3)), .Height = D(f(4)), .Rotation = D(f(5)) * Math.PI / 180, .TextString = rest(6)}
                        Case "MTEXT"
                            ent = New MText() With {.Location = P3(f(3)), .TextHeight = D(f(4)), .Contents = rest(5)}
                        Case "VIEWPORT"
                            ent = New Viewport() With {.CenterPoint = P3(f(3)), .Width = D(f(4)), .Height = D(f(5)), .ViewCenter = P2(f(6)), .ViewHeight = D(f(7))}
                        Case "ATTDEF"
                            ent = New AttributeDefinition() With {.Tag = f(3), .Position = P3(f(4)), .Height = D(f(5)), .TextString = rest(6)}
                        Case "INSERT"
                            If Not BlockTableInternal.Has(f(3)) Then BlockTableInternal.Add(New BlockTableRecord() With {.Name = f(3)})
                            Dim btr = CType(BlockTableInternal(f(3)).Obj, BlockTableRecord)
                            Dim br As New BlockReference(P3(f(4)), btr.ObjectId)
                            If f.Length > 5 AndAlso f(5).Trim() <> "" Then br.ScaleFactors = New Scale3d(D(f(5)))
                            If f.Length > 6 AndAlso f(6).Trim() <> "" Then br.Rotation = D(f(6)) * Math.PI / 180
                            br.pLayer = EnsureLayer(f(1))
                            br.pColor = Col(f(2))
                            target.AppendEntity(br)
                            Dim values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                            If f.Length > 7 Then
                                For Each kv In rest(7).Split("|"c)
                                    Dim k = kv.IndexOf("="c)
                                    If k > 0 Then values(kv.Substring(0, k).Trim()) = kv.Substring(k + 1)
                                Next
                            End If
                            For Each def In btr.Entities.OfType(Of AttributeDefinition)()
                                If def.Constant Then Continue For
                                Dim ar As New AttributeReference()
                                ar.SetAttributeFromBlock(def, br.BlockTransform)
                                If values.ContainsKey(def.Tag) Then ar.TextString = values(def.Tag) : values.Remove(def.Tag)
                                br.AttributeCollection.AppendAttribute(ar)
                            Next
                            For Each kv In values
                                br.AttributeCollection.AppendAttribute(New AttributeReference(br.Position, kv.Value, kv.Key, ObjectId.Null) With {.Layer = br.pLayer})
                            Next
                            last = br
                        Case "HATCH"
                            Dim h As New Hatch()
                            h.SetHatchPattern(HatchPatternType.PreDefined, f(3))
                            Dim first = True
                            For Each lp In rest(4).Split("|"c)
                                Dim tmp As New Polyline()
                                AddVertices(tmp, lp)
                                Dim hl As New HatchLoop(If(first, HatchLoopTypes.Outermost, HatchLoopTypes.Default) Or HatchLoopTypes.Polyline)
                                For Each v In tmp.pVerts
                                    hl.Polyline.Add(New BulgeVertex(v.Pt, v.Bulge))
                                Next
                                h.AppendLoop(hl)
                                first = False
                            Next
                            ent = h
                        Case "XDATA"
                            If last Is Nothing Then Throw New FormatException("XDATA without an entity before it")
                            If Not RegAppTableInternal.Has(f(1)) Then RegAppTableInternal.Add(New RegAppTableRecord() With {.Name = f(1)})
                            Dim rb As New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, f(1)))
                            If f.Length > 2 Then
                                For Each kv In rest(2).Split("|"c)
                                    Dim k = kv.IndexOf("="c)
                                    If k <= 0 Then Continue For
                                    Dim code = Integer.Parse(kv.Substring(0, k), Inv)
                                    Dim sv = kv.Substring(k + 1)
                                    Dim v As Object
                                    Select Case code
                                        Case 1040, 1041, 1042 : v = D(sv)
                                        Case 1070 : v = Short.Parse(sv, Inv)
                                        Case 1071 : v = Integer.Parse(sv, Inv)
                                        Case 1010, 1011, 1012, 1013 : v = P3(sv)
                                        Case Else : v = sv
                                    End Select
                                    rb.Add(New TypedValue(code, v))
                                Next
                            End If
                            last.XData = rb
                        Case Else
                            Throw New FormatException("unknown record " & f(0))
                    End Select
                    If ent IsNot Nothing Then
                        ent.pLayer = EnsureLayer(f(1))
                        ent.pColor = Col(f(2))
                        target.AppendEntity(ent)
                        last = ent
                    End If
                Catch ex As Teigha.Runtime.Exception
                    Throw
                Catch ex As System.Exception
                    Throw New Teigha.Runtime.Exception(ErrorStatus.FilerError, fileName & " line " & lineNo & ": " & ex.Message)
                End Try
            Next
            SetFilename(Path.GetFullPath(fileName))
        End Sub

        Private Shared Sub AddVertices(pl As Polyline, s As String)
            For Each v In s.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                Dim a = v.Split(","c)
                pl.AddVertexAt(pl.NumberOfVertices, New Point2d(D(a(0)), D(a(1))), If(a.Length > 2, D(a(2)), 0), 0, 0)
            Next
        End Sub

        Private Shared Function Verts(segs As IEnumerable(Of Point2d), bulges As IEnumerable(Of Double)) As String
            Return String.Join(" ", segs.Zip(bulges, Function(p, b) PT(p) & If(b <> 0, "," & N(b), "")))
        End Function

        Private Sub WriteDrawing(fileName As String)
            Dim o As New List(Of String) From {"# drawing of the host stand-in (plain text form)"}
            For Each l In LayerTableInternal.pRecords.Where(Function(r) Not r.pErased).Cast(Of LayerTableRecord)()
                o.Add("LAYER;" & l.Name & ";" & ColText(l.Color) & ";" & If(l.IsOff, "O", "") & If(l.IsFrozen, "F", "") & If(l.IsLocked, "L", ""))
            Next
            For Each r In RegAppTableInternal.pRecords.Where(Function(x) Not x.pErased).Cast(Of RegAppTableRecord)()
                o.Add("REGAPP;" & r.Name)
            Next
            For Each r In TextStyleTableInternal.pRecords.Where(Function(x) Not x.pErased).Cast(Of TextStyleTableRecord)()
                o.Add("STYLE;" & r.Name)
            Next
            Dim blocks = BlockTableInternal.pRecords.Where(Function(x) Not x.pErased).Cast(Of BlockTableRecord)().ToList()
            For Each b In blocks.Where(Function(x) Not x.IsLayout)
                o.Add("BLOCK;" & b.Name & ";" & PT(b.Origin))
                WriteEntities(b, o)
                o.Add("ENDBLOCK")
            Next
            WriteEntities(CType(BlockTableInternal(BlockTableRecord.ModelSpace).Obj, BlockTableRecord), o)
            For Each kv In LayoutDict.Entries
                Dim l = CType(kv.Value, Layout)
                If l.ModelType Then Continue For
                o.Add("LAYOUT;" & l.LayoutName)
                WriteEntities(CType(l.pBtr, BlockTableRecord), o)
                o.Add("ENDLAYOUT")
            Next
            File.WriteAllLines(fileName, o)
            SetFilename(Path.GetFullPath(fileName))
        End Sub

        Private Sub WriteEntities(b As BlockTableRecord, o As List(Of String))
            Dim overall = If(b.IsLayout, b.Entities.OfType(Of Viewport)().FirstOrDefault(), Nothing)
            For Each e In b.Entities.Cast(Of Entity)()
                Dim head = e.pLayer & ";" & ColText(e.pColor) & ";"
                Select Case True
                    Case TypeOf e Is Polyline
                        Dim pl = CType(e, Polyline)
                        o.Add("PLINE;" & head & If(pl.Closed, "1", "0") & ";" & Verts(pl.pVerts.Select(Function(v) v.Pt), pl.pVerts.Select(Function(v) v.Bulge)))
                    Case TypeOf e Is Line
                        Dim ln = CType(e, Line)
                        o.Add("LINE;" & head & PT(ln.StartPoint) & ";" & PT(ln.EndPoint))
                    Case TypeOf e Is Circle
                        Dim c = CType(e, Circle)
                        o.Add("CIRCLE;" & head & PT(c.Center) & ";" & N(c.Radius))
                    Case TypeOf e Is Arc
                        Dim a = CType(e, Arc)
                        o.Add("ARC;" & head & PT(a.Center) & ";" & N(a.Radius) & ";" & Deg(a.StartAngle) & ";" & Deg(a.EndAngle))
                    Case TypeOf e Is AttributeDefinition
                        Dim a = CType(e, AttributeDefinition)
                        o.Add("ATTDEF;" & head & a.Tag & ";" & PT(a.Position) & ";" & N(a.Height) & ";" & a.TextString)
                    Case TypeOf e Is DBText
                        Dim t = CType(e, DBText)
                        o.Add("TEXT;" & head & PT(t.Position) & ";" & N(t.Height) & ";" & Deg(t.Rotation) & ";" & t.TextString)
                    Case TypeOf e Is MText
                        Dim t = CType(e, MText)
                        o.Add("MTEXT;" & head & PT(t.Location) & ";" & N(t.TextHeight) & ";" & t.Contents)
                    Case TypeOf e Is BlockReference
                        Dim br = CType(e, BlockReference)
                        Dim atts = String.Join("|", br.pAttribs.Where(Function(a) Not a.pErased).Cast(Of AttributeReference)().Select(Function(a) a.Tag & "=" & a.TextString))
                        o.Add("INSERT;" & head & br.Name & ";" & PT(br.Position) & ";" & N(br.ScaleFactors.X) & ";" & Deg(br.Rotation) & ";" & atts)
                    Case TypeOf e Is Hatch
                        Dim h = CType(e, Hatch)
                        Dim loops = h.pLoops.Select(Function(l)
                                                        Dim s = l.Segs(0)
                                                        Return Verts(s.Select(Function(g) g.P1), s.Select(Function(g) g.Bulge))
                                                    End Function)
                        o.Add("HATCH;" & head & h.PatternName & ";" & String.Join("|", loops))
                    Case TypeOf e Is Viewport
                        If e Is overall Then Continue For
                        Dim v = CType(e, Viewport)
                        o.Add("VIEWPORT;" & head & PT(v.CenterPoint) & ";" & N(v.Width) & ";" & N(v.Height) & ";" & PT(v.ViewCenter) & ";" & N(v.ViewHeight))
                    Case Else
                        o.Add("# not kept: " & e.GetType().Name)
                        Continue For
                End Select
                Dim app As String = Nothing
                Dim parts As New List(Of String)
                For Each tv In e.pXData
                    If tv.TypeCode = DxfCode.ExtendedDataRegAppName Then
                        If app IsNot Nothing Then o.Add("XDATA;" & app & ";" & String.Join("|", parts))
                        app = CStr(tv.Value) : parts.Clear()
                    Else
                        Dim v = tv.Value
                        Dim sv = If(TypeOf v Is Double, N(CDbl(v)), If(TypeOf v Is Point3d, PT(CType(v, Point3d)), Convert.ToString(v, Inv)))
                        parts.Add(tv.TypeCode.ToString(Inv) & "=" & sv)
                    End If
                Next
                If app IsNot Nothing Then o.Add("XDATA;" & app & ";" & String.Join("|", parts))
            Next
        End Sub

        ''' <summary>Finds or makes the paper space block of a layout while reading.</summary>
        Private Class LayoutManagerAccess
            Private ReadOnly pDb As Database
            Public Sub New(db As Database)
                pDb = db
            End Sub
            Public Function PaperBlock(name As String) As BlockTableRecord
                Dim l = TryCast(pDb.LayoutDict.GetEntry(name), Layout)
                If l Is Nothing Then
                    Dim old = HostApplicationServices.WorkingDatabase
                    HostApplicationServices.WorkingDatabase = pDb
                    Try
                        LayoutManager.Current.CreateLayout(name)
                    Finally
                        HostApplicationServices.WorkingDatabase = old
                    End Try
                    l = CType(pDb.LayoutDict.GetEntry(name), Layout)
                End If
                Return CType(l.pBtr, BlockTableRecord)
            End Function
        End Class
    End Class

End Namespace

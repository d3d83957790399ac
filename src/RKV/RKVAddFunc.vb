Imports Bricscad.ApplicationServices
Imports TORTERIO.TORTERIOAcadConn
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.RKV.RKVBase

Namespace RKV

    ''' <summary>
    ''' Additional functions of a configuration (RKVAddFuncItem): run from the palette's box, from
    ''' the command RKVAddF and before an import whose configuration lists their IDs. The item's
    ''' FuncName picks the function, FuncParam is its parameter.
    ''' </summary>
    Public Class RKVAddFunc

        ''' <summary>Room area difference: the drawn area of each room against the area its label states.</summary>
        Public Const FuncName_RoomAreaDiffPercent As String = "RoomAreaDiffPercent"

        ''' <summary>Attribute holding the stated room area when the item gives no FuncParam.</summary>
        Public Const DefaultAreaAttTag As String = "FLAECHE"

        ''' <summary>
        ''' Command RKVAddF: runs the additional function with that ID on the current drawing with
        ''' the trades of its own configuration, and shows the messages it raised.
        ''' </summary>
        Public Shared Sub StartAddFunc(ByVal AddFuncID As Integer, ByVal RKVSettings As RKVSettings)
            Dim lastID As Long = TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.All)
            RKVAddFuncItem.SelectedItem = RKVAddFuncItem.GetAddFuncItemByID(AddFuncID)
            If RKVAddFuncItem.SelectedItem Is Nothing Then
                TORTERIOMessaging.MessageAdd("Zusatzfunktion (" & AddFuncID & ") nicht gefunden", "TORTERIO.RKV.RKVAddFunc.StartAddFunc", Nothing, TORTERIOMessaging.MsgTypes.Exklamation)
            Else
                Try
                    Dim gewerkItems As List(Of RKVGewerkItem) = RKVConfigDb.getGewerkItems(RKVAddFuncItem.SelectedItem.ConfigID)
                    If Not execAddFunc(RKVAddFuncItem.SelectedItem, gewerkItems, RKVConfigDb.getAttTranslateStrings(), RKVSettings) Then
                        TORTERIOMessaging.MessageAdd("Zusatzfunktion (" & RKVAddFuncItem.SelectedItem.FuncBez & ") konnte nicht fehlerfrei durchgeführt werden", "TORTERIO.RKV.RKVAddFunc.StartAddFunc", Nothing, TORTERIOMessaging.MsgTypes.Exklamation)
                    End If
                Catch ex As Exception
                    TORTERIOMessaging.MessageAdd("Unbekannter Fehler bei Ausführung der Zusatzfunktion", "TORTERIO.RKV.RKVAddFunc.StartAddFunc", ex, TORTERIOMessaging.MsgTypes.Exklamation)
                End Try
            End If
            If TORTERIOMessaging.MessagesErrOccured(lastID) Then
                TORTERIOMessaging.MessagesShow(lastID)
            End If
        End Sub

        ''' <summary>
        ''' Runs one additional function on the current drawing. False when the item is missing,
        ''' its function is unknown or the function could not run; rooms it flags are no failure.
        ''' </summary>
        Public Shared Function execAddFunc(ByVal AddFuncItem As RKVAddFuncItem, ByVal GewerkItems As List(Of RKVGewerkItem),
                                           ByVal AttTransColl As Collection, ByVal RKVSettings As RKVSettings) As Boolean
            If AddFuncItem Is Nothing Then Return False
            Select Case AddFuncItem.FuncName.Trim.ToUpper
                Case FuncName_RoomAreaDiffPercent.ToUpper
                    Return execRoomAreaDiffPercent(AddFuncItem, GewerkItems, AttTransColl, RKVSettings)
                Case Else
                    TORTERIOMessaging.MessageAdd("Unbekannte Zusatzfunktion '" & AddFuncItem.FuncName & "'", "TORTERIO.RKV.RKVAddFunc.execAddFunc", Nothing, TORTERIOMessaging.MsgTypes.Error)
                    Return False
            End Select
        End Function

        ''' <summary>
        ''' True when the drawn area differs from the stated area by more than LimitPercent of the
        ''' stated area: drawn 11, stated 10, limit 5 gives 10 % and True. A stated area of 0 or
        ''' less cannot be compared and gives False.
        ''' </summary>
        Public Shared Function isRoomAreaDiffOverLimit(ByVal DrawnArea As Double, ByVal StatedArea As Double, ByVal LimitPercent As Double) As Boolean
            If StatedArea <= 0 Then Return False
            Return Math.Abs(DrawnArea - StatedArea) / StatedArea * 100.0 > LimitPercent
        End Function

        ''' <summary>
        ''' Reads the rooms of the trades from the current drawing and flags every room whose drawn
        ''' area differs from the area in its label attribute (FuncParam, else FLAECHE) by more than
        ''' RKVAddFunc_RoomAreaDiffPercent percent: the room gets the error and a check message lists it.
        ''' </summary>
        Private Shared Function execRoomAreaDiffPercent(ByVal AddFuncItem As RKVAddFuncItem, ByVal GewerkItems As List(Of RKVGewerkItem),
                                                        ByVal AttTransColl As Collection, ByVal RKVSettings As RKVSettings) As Boolean
            Dim doc As Document = TORTERIOAcConn.AcadDocument_Current
            If doc Is Nothing OrElse GewerkItems Is Nothing OrElse GewerkItems.Count = 0 Then Return False

            Dim attTag As String = If(AddFuncItem.FuncParam.Trim <> String.Empty, AddFuncItem.FuncParam.Trim, DefaultAreaAttTag)
            Dim resultObjects As List(Of RKVResultObj) = Nothing
            Using docLock As DocumentLock = doc.LockDocument()
                ' Reading marks the objects with the program's extended data, whose application
                ' name a drawing that was never checked does not have yet.
                If Not RKVGeomLib.registerEedAppNames(doc) Then Return False
                If Not RKVGeomLib.getResultGeomObjects(doc, GewerkItems, AddFuncItem.ConfigID, False, Nothing, AttTransColl, resultObjects, RKVSettings) Then Return False
            End Using
            If resultObjects Is Nothing Then Return True

            For Each resObj As RKVResultObj In resultObjects
                Dim room As RKVResultArea = TryCast(resObj, RKVResultArea)
                If room Is Nothing OrElse Not room.IDisOK() Then Continue For
                Dim stated As Double
                If Not Double.TryParse(getLabelAttValue(room, attTag).Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, stated) Then Continue For
                If isRoomAreaDiffOverLimit(room.pArea, stated, RKVSettings.RKVAddFunc_RoomAreaDiffPercent) Then
                    room.AddError("Flächendifferenz über " & RKVSettings.RKVAddFunc_RoomAreaDiffPercent & "%: gezeichnet " & Math.Round(room.pArea, 2) & ", " & attTag & " " & stated)
                    TORTERIOMessaging.MessageAdd("Raum '" & room.pIDResultValue & "': " & room.pErrString, "TORTERIO.RKV.RKVAddFunc.RoomAreaDiffPercent", Nothing, TORTERIOMessaging.MsgTypes.CheckResults)
                End If
            Next
            Return True
        End Function

        ''' <summary>Value of the label attribute with that tag (original or translated name, case ignored); "" when there is none.</summary>
        Private Shared Function getLabelAttValue(ByVal Room As RKVResultObj, ByVal Tag As String) As String
            For Each lbl As RKVResultLabel In Room.pLabelObjs
                For Each att As RKVResultAttItem In lbl.pAttributes
                    If String.Equals(att.pNameOrig, Tag, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(att.pNameTranslated, Tag, StringComparison.OrdinalIgnoreCase) Then Return att.pValue
                Next
            Next
            Return ""
        End Function

    End Class

End Namespace

Namespace Global.TORTERIO.TORTERIOAcadConn
    Public Module TORTERIOAcTools
        ''' <summary>
        ''' Returns Nothing when the prompt is cancelled or the picked entity's class name, such as
        ''' AcDbPolyline, is not in geomNames; otherwise opens the pick through the caller's
        ''' transaction in the given mode.
        ''' </summary>
        Public Function selectSingle_byGeomName(trans As Transaction, doc As Document, prompt As String, geomNames As String(), mode As Teigha.DatabaseServices.OpenMode, flag As Boolean) As DBObject
            Dim res = doc.Editor.GetEntity(prompt)
            If res.Status <> Bricscad.EditorInput.PromptStatus.OK OrElse Not geomNames.Contains(res.ObjectId.ObjectClass.Name) Then Return Nothing
            Return trans.GetObject(res.ObjectId, mode)
        End Function

        Public Function getModelSpace(trans As Transaction, db As Database, mode As Teigha.DatabaseServices.OpenMode) As BlockTableRecord
            Return trans.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(db), mode)
        End Function
    End Module
End Namespace

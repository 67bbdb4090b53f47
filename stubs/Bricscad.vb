' A plain stand-in for BricsCAD and its .NET API. Main does BricsCAD's part.

Public Module Program
	Sub Main(args As String())
		Assembly.LoadFrom(args(0)).GetTypes().SelectMany(Function(t) t.GetMethods()).First(Function(m) m.GetCustomAttribute(Of Teigha.Runtime.CommandMethodAttribute)?.GlobalName = args(1)).Invoke(Nothing, Nothing)
		For Each e In ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database.ModelSpace.Entities.OfType(Of Civil.AlignmentHorizontal).SelectMany(Function(a) a.Elements)
			Console.WriteLine(String.Join(" ", e.Select(Function(p) $"({p.Z.Real}|{p.Z.Imaginary})")))
		Next
	End Sub
End Module

Namespace Global.Teigha.Runtime
	Public Enum CommandFlags : Modal : End Enum
	Public Class CommandMethodAttribute : Inherits Attribute
		Public GlobalName As String
		Sub New(name As String, flags As CommandFlags)
			GlobalName = name
		End Sub
	End Class
End Namespace

Namespace Global.Teigha.Geometry
	Public Structure Point2d
		Public Z As Complex
	End Structure
	Public Class LineSegment2d
		Public StartPoint, EndPoint As Point2d
	End Class
	Public Class CircularArc2d
		Public StartPoint, EndPoint As Point2d, Sense As Integer, Center, Radius As Complex
		Sub New(s As Point2d, e As Point2d, b As Double)
			StartPoint = s
			EndPoint = e
			Sense = Math.Sign(b)
			Center = (s.Z + e.Z) / 2 + Complex.ImaginaryOne * (e.Z - s.Z) * (1 - b * b) / (4 * b)
			Radius = s.Z - Center
		End Sub
		Function GetParameterOf(p As Point2d) As Double
			Dim a = Sense * ((p.Z - Center) / Radius).Phase
			Return If(a < 0, a + Math.Tau, a)
		End Function
		Function EvaluatePoint(t As Double) As Point2d
			Return New Point2d With {.Z = Center + Radius * Complex.FromPolarCoordinates(1, Sense * t)}
		End Function
	End Class
End Namespace

Namespace Global.Teigha.DatabaseServices
	Public Enum OpenMode : ForRead : ForWrite : End Enum
	Public Class DBObject
		Sub SetDatabaseDefaults()
		End Sub
		Function ObjectClass() As Object
			Return New With {.Name = "AcDb" & Me.GetType().Name}
		End Function
	End Class
	Public Class Polyline : Inherits DBObject
		Public Points As New List(Of Point2d), Bulges As New List(Of Double), Closed As Boolean
		Function NumberOfVertices() As Integer
			Return Points.Count
		End Function
		Function GetBulgeAt(i As Integer) As Double
			Return Bulges(i)
		End Function
		Function GetLineSegment2dAt(i As Integer) As LineSegment2d
			Return New LineSegment2d With {.StartPoint = Points(i), .EndPoint = Points((i + 1) Mod Points.Count)}
		End Function
		Function GetArcSegment2dAt(i As Integer) As CircularArc2d
			Return New CircularArc2d(Points(i), Points((i + 1) Mod Points.Count), Bulges(i))
		End Function
	End Class
	Public Class BlockTableRecord : Inherits DBObject
		Public Entities As New List(Of DBObject)
		Sub AppendEntity(entity As DBObject)
			Entities.Add(entity)
		End Sub
	End Class
	Public Class Database
		Public ModelSpace As New BlockTableRecord, TransactionManager As New TransactionManager
	End Class
	Public Module SymbolUtilityServices
		Function GetBlockModelSpaceId(db As Database) As DBObject
			Return db.ModelSpace
		End Function
	End Module
	Public Class TransactionManager
		Function StartTransaction() As Transaction
			Return New Transaction
		End Function
	End Class
	Public Class Transaction
		''' <summary>
		''' Returns the given object itself and ignores the mode, unlike BricsCAD, which opens the
		''' object behind an ObjectId and refuses changes to objects opened for read.
		''' </summary>
		Function GetObject(id As DBObject, mode As OpenMode) As DBObject
			Return id
		End Function
		Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
		End Sub
		''' <summary>
		''' Commit and Dispose do nothing here, whereas in BricsCAD Commit keeps the changes and
		''' disposing without Commit undoes them.
		''' </summary>
		Sub Commit()
		End Sub
		Sub Dispose()
		End Sub
	End Class
End Namespace

Namespace Civil
	Public Class AlignmentHorizontal : Inherits DBObject
		Public Elements As New List(Of Point2d())
		Sub AddLineFixed(s As Point2d, e As Point2d)
			Elements.Add({s, e})
		End Sub
		Sub AddArcFixed(s As Point2d, m As Point2d, e As Point2d)
			Elements.Add({s, m, e})
		End Sub
	End Class
End Namespace

Namespace EditorInput
	Public Enum PromptStatus : OK : Cancel : End Enum
	Public Class PromptEntityResult
		Public Status As PromptStatus, ObjectId As DBObject
	End Class
	Public Class Editor
		''' <summary>
		''' Reads a console line instead of a pick: each x y bulge triple adds a vertex, one
		''' leftover token marks the polyline closed, and an empty line gives Cancel.
		''' </summary>
		Function GetEntity(prompt As String) As PromptEntityResult
			Console.WriteLine(prompt)
			Dim v = Console.ReadLine().Split(" "c, StringSplitOptions.RemoveEmptyEntries)
			Dim pl As New Polyline With {.Closed = v.Length Mod 3 = 1}
			For i = 0 To v.Length - 2 Step 3
				pl.Points.Add(New Point2d With {.Z = New Complex(v(i), v(i + 1))})
				pl.Bulges.Add(v(i + 2))
			Next
			Return New PromptEntityResult With {.ObjectId = pl, .Status = If(v.Length = 0, PromptStatus.Cancel, PromptStatus.OK)}
		End Function
		Sub WriteMessage(message As String)
			Console.Write(message)
		End Sub
	End Class
End Namespace

Namespace ApplicationServices
	Public Class Application
		Public Class DocumentManager
			Public Shared MdiActiveDocument As New Document
		End Class
	End Class
	Public Class Document
		Public Editor As New EditorInput.Editor, Database As New Database
		Function LockDocument() As DocumentLock
			Return New DocumentLock
		End Function
	End Class
	Public Class DocumentLock
		Sub Dispose()
		End Sub
	End Class
End Namespace

' Stand-in for the CAD host's automation library (namespace MicroStationDGN): not the host itself,
' only the types and members that the panel calls. Its state comes from the session file named
' by MSTN_SESSION and from standard input, one command a line (see Host.Run), and it prints what
' the host would show. On a real machine the real library takes its place.

''' <summary>
''' The one host of this process: every New Application talks to it.
''' </summary>
Public Class Host
    ''' <summary>Nothing until the first New Application starts the host from MSTN_SESSION.</summary>
    Public Shared Current As Host
    Private Shared Reading As Boolean
    Friend Running As Boolean
    Friend Context As SynchronizationContext
    Friend ReadOnly Settings As New Settings
    Friend ReadOnly Cells As New List(Of CellInformation)
    Friend ReadOnly Applications As New List(Of Application)
    Friend ReadOnly Model As New ModelReference
    Friend ReadOnly CommandState As New CommandState

    ''' <summary>Carries out the session file's lines; without such a file the host is not running.</summary>
    Friend Sub New(ByVal sessionPath As String)
        Running = File.Exists(sessionPath)
        If Running Then
            For Each line As String In File.ReadAllLines(sessionPath)
                Run(line)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Reads standard input on a background thread and carries out each line on the thread of
    ''' Context, or at once where there is none.
    ''' </summary>
    Friend Sub ReadStandardInput()
        If Reading Then Return
        Reading = True
        Dim reader As New Thread(
            Sub()
                Dim line As String = Console.ReadLine()
                While line IsNot Nothing
                    Dim command As String = line
                    If Context Is Nothing Then
                        Run(command)
                    Else
                        Context.Post(Sub(state) Run(command), Nothing)
                    End If
                    line = Console.ReadLine()
                End While
            End Sub)
        reader.IsBackground = True
        reader.Start()
    End Sub

    ''' <summary>Carries out one line of a session; a line it does not know goes to standard error.</summary>
    Public Sub Run(ByVal line As String)
        Dim words() As String = line.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
        If words.Length = 0 OrElse words(0).StartsWith("#") Then Return
        Try
            Select Case words(0)
                Case "cell"
                    Cells.Add(New CellInformation With {.Name = words(1), .IsShared = words.Length > 2 AndAlso words(2) = "shared"})
                Case "activecell"
                    Settings.CellName = words(1)
                Case "scale"
                    Settings.ScaleValue = New Point3d With {.X = Number(words(1)), .Y = Number(words(2)), .Z = Number(words(3))}
                Case "unload"
                    For Each app As Application In Applications.ToArray()
                        app.RaiseUnload(words(1))
                    Next
                Case "line"
                    Model.Elements.Add(New Element("line", "", PointAt(words, 1), PointAt(words, 3)))
                Case "point"
                    CommandState.DataPoint(PointAt(words, 1), Model)
                Case "move"
                    CommandState.Move(PointAt(words, 1))
                Case "reset"
                    CommandState.Reset()
                Case Else
                    Console.Error.WriteLine("unknown line: " & line)
            End Select
        Catch ex As Exception When TypeOf ex Is IndexOutOfRangeException OrElse TypeOf ex Is FormatException
            Console.Error.WriteLine("unknown line: " & line)
        End Try
    End Sub

    Private Shared Function Number(ByVal word As String) As Double
        Return Double.Parse(word, CultureInfo.InvariantCulture)
    End Function

    Private Shared Function PointAt(ByVal words() As String, ByVal index As Integer) As Point3d
        Return New Point3d With {.X = Number(words(index)), .Y = Number(words(index + 1))}
    End Function
End Class

Public Class Application
    Public Event Unload(ByVal DGNName As String)
    Private ReadOnly Session As Host

    Public Sub New()
        If Host.Current Is Nothing Then
            Host.Current = New Host(Environment.GetEnvironmentVariable("MSTN_SESSION"))
            If Host.Current.Running Then Host.Current.ReadStandardInput()
        End If
        Session = Host.Current
        Session.Context = SynchronizationContext.Current
        Session.Applications.Add(Me)
    End Sub

    ''' <summary>True while the host runs.</summary>
    Public ReadOnly Property Visible As Boolean
        Get
            Return Session.Running
        End Get
    End Property

    Public Sub Quit()
        Session.Running = False
    End Sub

    Public ReadOnly Property ActiveSettings As Settings
        Get
            Return Session.Settings
        End Get
    End Property

    Public ReadOnly Property CommandState As CommandState
        Get
            Return Session.CommandState
        End Get
    End Property

    Public ReadOnly Property ActiveModelReference As ModelReference
        Get
            Return Session.Model
        End Get
    End Property

    Public Function Matrix3dIdentity() As Matrix3d
        Matrix3dIdentity.RowX.X = 1
        Matrix3dIdentity.RowY.Y = 1
        Matrix3dIdentity.RowZ.Z = 1
    End Function

    ''' <summary>A cell at Origin: its origin and the ends of its x and y axes, turned by Rotation and scaled.</summary>
    Public Function CreateCellElement2(ByVal CellName As String, ByVal Origin As Point3d, ByVal Scale As Point3d, ByVal TrueScale As Boolean, ByVal Rotation As Matrix3d) As CellElement
        Return New CellElement(CellName, CellPoints(Origin, Scale, Rotation))
    End Function

    Public Function CreateSharedCellElement2(ByVal CellName As String, ByVal Origin As Point3d, ByVal Scale As Point3d, ByVal TrueScale As Boolean, ByVal Rotation As Matrix3d) As SharedCellElement
        Return New SharedCellElement(CellName, CellPoints(Origin, Scale, Rotation))
    End Function

    Private Shared Function CellPoints(ByVal Origin As Point3d, ByVal Scale As Point3d, ByVal Rotation As Matrix3d) As Point3d()
        Dim xEnd As Point3d = Origin
        Dim yEnd As Point3d = Origin
        xEnd.X += Rotation.RowX.X * Scale.X
        xEnd.Y += Rotation.RowY.X * Scale.X
        yEnd.X += Rotation.RowX.Y * Scale.Y
        yEnd.Y += Rotation.RowY.Y * Scale.Y
        Return New Point3d() {Origin, xEnd, yEnd}
    End Function

    Public Sub ShowCommand(ByVal Command As String)
        Console.WriteLine("command: " & Command)
    End Sub

    Public Sub ShowPrompt(ByVal Prompt As String)
        Console.WriteLine("prompt: " & Prompt)
    End Sub

    ''' <summary>Lists the attached library's cells in the order they were added.</summary>
    Public Function GetCellInformationEnumerator(ByVal IncludeShared As Boolean, ByVal IncludeLibrary As Boolean) As CellInformationEnumerator
        Return New CellInformationEnumerator With {.Cells = Session.Cells.ToArray()}
    End Function

    Friend Sub RaiseUnload(ByVal DGNName As String)
        RaiseEvent Unload(DGNName)
    End Sub
End Class

Public Class Settings
    Public CellName As String = ""
    Friend ScaleValue As Point3d = New Point3d With {.X = 1, .Y = 1, .Z = 1}

    ''' <summary>The active scale; a scale set by the panel is printed.</summary>
    Public Property Scale As Point3d
        Get
            Return ScaleValue
        End Get
        Set(ByVal value As Point3d)
            ScaleValue = value
            Console.WriteLine(String.Format(CultureInfo.InvariantCulture, "scale: {0} {1} {2}", value.X, value.Y, value.Z))
        End Set
    End Property
End Class

Public Class CellInformation
    Public Name As String
    Public IsShared As Boolean
End Class

Public Class CellInformationEnumerator
    Friend Cells() As CellInformation
    Private Index As Integer = -1

    Public Function MoveNext() As Boolean
        Index += 1
        Return Index < Cells.Length
    End Function

    Public ReadOnly Property Current As CellInformation
        Get
            Return Cells(Index)
        End Get
    End Property
End Class

''' <summary>The current command and its locate: a pick, then dynamics once Accept starts them.</summary>
Public Class CommandState
    Private Command As ILocateCommandEvents
    Private Dynamic As Boolean
    Private Located As Element
    Private ReadOnly View As New View

    ''' <summary>Makes Command the current command and starts it; dynamics end.</summary>
    Public Sub StartLocate(ByVal Command As ILocateCommandEvents)
        Me.Command = Command
        Dynamic = False
        Command.Start()
    End Sub

    Public Sub StartDynamics()
        Dynamic = True
    End Sub

    ''' <summary>A data point: picks the first element of the model within 0.5, or is accepted while dynamics run.</summary>
    Friend Sub DataPoint(ByVal point As Point3d, ByVal model As ModelReference)
        If Command Is Nothing Then Return
        If Dynamic Then
            Command.Accept(Located, point, View)
            Return
        End If
        Located = model.Elements.Find(Function(element) element.Near(point))
        If Located Is Nothing Then
            Command.LocateFailed()
            Return
        End If
        Dim accepted As Boolean = True
        Command.LocateFilter(Located, point, accepted)
        If accepted Then Command.Accept(Located, point, View)
    End Sub

    Friend Sub Move(ByVal point As Point3d)
        If Command IsNot Nothing AndAlso Dynamic Then Command.Dynamics(point, View, MsdDrawingMode.msdDrawingModeTemporary)
    End Sub

    Friend Sub Reset()
        If Command IsNot Nothing Then Command.LocateReset()
    End Sub

    Public Function CreateLocateCriteria(ByVal ReplaceCurrent As Boolean) As LocateCriteria
        Return New LocateCriteria
    End Function

    Public Sub SetLocateCriteria(ByVal Criteria As LocateCriteria)
    End Sub

    Public Sub EnableAccuSnap()
    End Sub
End Class

Public Class LocateCriteria
End Class

Public Class ModelReference
    Friend ReadOnly Elements As New List(Of Element)

    Public Sub AddElement(ByVal Element As Element)
        Elements.Add(Element)
        Console.WriteLine("added: " & Element.ToString())
    End Sub
End Class

Public Class View
End Class

Public Enum MsdDrawingMode
    msdDrawingModeTemporary
End Enum

Public Structure Point3d
    Public X As Double
    Public Y As Double
    Public Z As Double
End Structure

Public Structure Matrix3d
    Public RowX As Point3d
    Public RowY As Point3d
    Public RowZ As Point3d
End Structure

''' <summary>An element of the model: its kind, its name and its points.</summary>
Public Class Element
    Friend Kind As String
    Friend Name As String
    Friend Points() As Point3d

    Friend Sub New(ByVal kind As String, ByVal name As String, ByVal ParamArray points() As Point3d)
        Me.Kind = kind
        Me.Name = name
        Me.Points = points
    End Sub

    Public Function Clone() As Element
        Clone = CType(MemberwiseClone(), Element)
        Clone.Points = CType(Points.Clone(), Point3d())
    End Function

    ''' <summary>Turns the points about Pivot in the XY plane by AboutZ radians, counter-clockwise.</summary>
    Public Sub Rotate(ByRef Pivot As Point3d, ByVal AboutX As Double, ByVal AboutY As Double, ByVal AboutZ As Double)
        Dim cos As Double = Math.Cos(AboutZ)
        Dim sin As Double = Math.Sin(AboutZ)
        For i As Integer = 0 To Points.Length - 1
            Dim dx As Double = Points(i).X - Pivot.X
            Dim dy As Double = Points(i).Y - Pivot.Y
            Points(i).X = Pivot.X + dx * cos - dy * sin
            Points(i).Y = Pivot.Y + dx * sin + dy * cos
        Next
    End Sub

    ''' <summary>Reflects the points across the line through Point1 and Point2.</summary>
    Public Sub Mirror(ByRef Point1 As Point3d, ByRef Point2 As Point3d)
        Dim ux As Double = Point2.X - Point1.X
        Dim uy As Double = Point2.Y - Point1.Y
        For i As Integer = 0 To Points.Length - 1
            Dim dx As Double = Points(i).X - Point1.X
            Dim dy As Double = Points(i).Y - Point1.Y
            Dim along As Double = (dx * ux + dy * uy) / (ux * ux + uy * uy)
            Points(i).X = Point1.X + 2 * along * ux - dx
            Points(i).Y = Point1.Y + 2 * along * uy - dy
        Next
    End Sub

    ''' <summary>True where point lies within 0.5 of a segment between two of the points.</summary>
    Friend Function Near(ByVal point As Point3d) As Boolean
        For i As Integer = 1 To Points.Length - 1
            Dim a As Point3d = Points(i - 1)
            Dim dx As Double = Points(i).X - a.X
            Dim dy As Double = Points(i).Y - a.Y
            Dim along As Double = 0
            If dx <> 0 Or dy <> 0 Then along = Math.Max(0, Math.Min(1, ((point.X - a.X) * dx + (point.Y - a.Y) * dy) / (dx * dx + dy * dy)))
            If Math.Sqrt((a.X + along * dx - point.X) ^ 2 + (a.Y + along * dy - point.Y) ^ 2) <= 0.5 Then Return True
        Next
        Return False
    End Function

    Public Sub Redraw(ByVal DrawMode As MsdDrawingMode)
        Console.WriteLine("redraw " & DrawMode.ToString() & ": " & ToString())
    End Sub

    Public Overrides Function ToString() As String
        Dim text As String = Kind & If(Name = "", "", " " & Name)
        For Each p As Point3d In Points
            text &= String.Format(CultureInfo.InvariantCulture, " ({0:0.000}, {1:0.000})", p.X, p.Y)
        Next
        Return text
    End Function
End Class

Public Class CellElement
    Inherits Element

    Friend Sub New(ByVal name As String, ByVal ParamArray points() As Point3d)
        MyBase.New("cell", name, points)
    End Sub
End Class

Public Class SharedCellElement
    Inherits Element

    Friend Sub New(ByVal name As String, ByVal ParamArray points() As Point3d)
        MyBase.New("shared cell", name, points)
    End Sub
End Class

''' <summary>The command that the host calls while the user picks and drags.</summary>
Public Interface ILocateCommandEvents
    Sub Start()
    Sub Cleanup()
    Sub Dynamics(ByRef Point As Point3d, ByVal View As View, ByVal DrawMode As MsdDrawingMode)
    Sub LocateFailed()
    Sub LocateReset()
    Sub LocateFilter(ByVal Element As Element, ByRef Point As Point3d, ByRef Accepted As Boolean)
    Sub Accept(ByVal Element As Element, ByRef Point As Point3d, ByVal View As View)
End Interface

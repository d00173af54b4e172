' Stand-in for the Civil 3D/AutoCAD API: the civil document's object and label styles.
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.Civil.DatabaseServices.Styles

    Public MustInherit Class StyleBase
        Inherits DBObject
    End Class

    Public Class AlignmentStyle
        Inherits StyleBase
    End Class

    Public Class FeatureLineStyle
        Inherits StyleBase
    End Class

    Public Class ParcelStyle
        Inherits StyleBase
    End Class

    Public Class PipeStyle
        Inherits StyleBase
    End Class

    Public Class PointStyle
        Inherits StyleBase
    End Class

    Public Class ProfileStyle
        Inherits StyleBase
    End Class

    Public Class ProfileViewStyle
        Inherits StyleBase
    End Class

    Public Class SectionStyle
        Inherits StyleBase
    End Class

    Public Class SectionViewStyle
        Inherits StyleBase
    End Class

    Public Class StructureStyle
        Inherits StyleBase
    End Class

    Public Class SurfaceStyle
        Inherits StyleBase
    End Class

    ''' <summary>A label style; its child styles are the label styles whose parent it is.</summary>
    Public Class LabelStyle
        Inherits StyleBase

        Public ReadOnly Property ChildrenCount As Integer
            Get
                Return Database.IdsOf(GetType(LabelStyle), Me).Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As ObjectId
            Get
                Return Database.IdsOf(GetType(LabelStyle), Me)(index)
            End Get
        End Property
    End Class

    ''' <summary>The ids of a drawing's top-level styles of one kind, in drawing order.</summary>
    Public Class StyleCollection
        Implements IEnumerable(Of ObjectId)

        ''' <summary>
        ''' Only enumeration is offered; Civil 3D's style collections also have lookups by name and
        ''' index, Contains and Add, which are absent here.
        ''' </summary>
        Private Database As Database
        Private Kind As String

        Friend Shared Function Make(Of T As {StyleCollection, New})(ByVal db As Database, ByVal kind As String) As T
            Return New T With {.Database = db, .Kind = kind}
        End Function

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return Database.IdsOf(GetType(StyleBase), Nothing, Kind).GetEnumerator()
        End Function

        Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class AlignmentStyleCollection
        Inherits StyleCollection
    End Class

    Public Class FeatureLineStyleCollection
        Inherits StyleCollection
    End Class

    Public Class ParcelStyleCollection
        Inherits StyleCollection
    End Class

    Public Class PipeStyleCollection
        Inherits StyleCollection
    End Class

    Public Class ProfileStyleCollection
        Inherits StyleCollection
    End Class

    Public Class ProfileViewStyleCollection
        Inherits StyleCollection
    End Class

    Public Class SectionStyleCollection
        Inherits StyleCollection
    End Class

    Public Class SectionViewStyleCollection
        Inherits StyleCollection
    End Class

    Public Class StructureStyleCollection
        Inherits StyleCollection
    End Class

    Public Class SurfaceStyleCollection
        Inherits StyleCollection
    End Class

    ''' <summary>
    ''' Holds eleven object style collections and the label styles, far fewer than Civil 3D's
    ''' StylesRoot.
    ''' </summary>
    Public Class StylesRoot
        Public ReadOnly Property AlignmentStyles As AlignmentStyleCollection
        Public ReadOnly Property FeatureLineStyles As FeatureLineStyleCollection
        Public ReadOnly Property ParcelStyles As ParcelStyleCollection
        Public ReadOnly Property PipeStyles As PipeStyleCollection
        Public ReadOnly Property PointStyles As StyleCollection
        Public ReadOnly Property ProfileStyles As ProfileStyleCollection
        Public ReadOnly Property ProfileViewStyles As ProfileViewStyleCollection
        Public ReadOnly Property SectionStyles As SectionStyleCollection
        Public ReadOnly Property SectionViewStyles As SectionViewStyleCollection
        Public ReadOnly Property StructureStyles As StructureStyleCollection
        Public ReadOnly Property SurfaceStyles As SurfaceStyleCollection
        Public ReadOnly Property LabelStyles As LabelStylesRoot

        Friend Sub New(ByVal db As Database)
            AlignmentStyles = StyleCollection.Make(Of AlignmentStyleCollection)(db, "AlignmentStyle")
            FeatureLineStyles = StyleCollection.Make(Of FeatureLineStyleCollection)(db, "FeatureLineStyle")
            ParcelStyles = StyleCollection.Make(Of ParcelStyleCollection)(db, "ParcelStyle")
            PipeStyles = StyleCollection.Make(Of PipeStyleCollection)(db, "PipeStyle")
            PointStyles = StyleCollection.Make(Of StyleCollection)(db, "PointStyle")
            ProfileStyles = StyleCollection.Make(Of ProfileStyleCollection)(db, "ProfileStyle")
            ProfileViewStyles = StyleCollection.Make(Of ProfileViewStyleCollection)(db, "ProfileViewStyle")
            SectionStyles = StyleCollection.Make(Of SectionStyleCollection)(db, "SectionStyle")
            SectionViewStyles = StyleCollection.Make(Of SectionViewStyleCollection)(db, "SectionViewStyle")
            StructureStyles = StyleCollection.Make(Of StructureStyleCollection)(db, "StructureStyle")
            SurfaceStyles = StyleCollection.Make(Of SurfaceStyleCollection)(db, "SurfaceStyle")
            LabelStyles = New LabelStylesRoot(db)
        End Sub
    End Class

    ''' <summary>
    ''' The label style collections; each kind is its path without the plural, such as
    ''' ParcelAreaLabelStyle for ParcelLabelStyles.AreaLabelStyles.
    ''' </summary>
    Public Class LabelStylesRoot
        ''' <summary>
        ''' Only these label style roots exist here, while Civil 3D's LabelStylesRoot also has roots
        ''' for alignments, profiles and other objects.
        ''' </summary>
        Public ReadOnly Property GeneralCurveLabelStyles As StyleCollection
        Public ReadOnly Property GeneralLineLabelStyles As StyleCollection
        Public ReadOnly Property GeneralNoteLabelStyles As StyleCollection
        Public ReadOnly Property ParcelLabelStyles As New ParcelLabelStylesRoot
        Public ReadOnly Property PipeLabelStyles As New PipeLabelStylesRoot
        Public ReadOnly Property ProfileViewLabelStyles As New ProfileViewLabelStylesRoot
        Public ReadOnly Property StructureLabelStyles As New StructureLabelStylesRoot
        Public ReadOnly Property SurfaceLabelStyles As New SurfaceLabelStylesRoot

        Friend Sub New(ByVal db As Database)
            Dim make = Function(kind As String) StyleCollection.Make(Of StyleCollection)(db, kind)
            GeneralCurveLabelStyles = make("GeneralCurveLabelStyle")
            GeneralLineLabelStyles = make("GeneralLineLabelStyle")
            GeneralNoteLabelStyles = make("GeneralNoteLabelStyle")
            ParcelLabelStyles.AreaLabelStyles = make("ParcelAreaLabelStyle")
            ParcelLabelStyles.CurveLabelStyles = make("ParcelCurveLabelStyle")
            ParcelLabelStyles.LineLabelStyles = make("ParcelLineLabelStyle")
            PipeLabelStyles.CrossSectionLabelStyles = make("PipeCrossSectionLabelStyle")
            PipeLabelStyles.PlanProfileLabelStyles = make("PipePlanProfileLabelStyle")
            ProfileViewLabelStyles.DepthLabelStyles = make("ProfileViewDepthLabelStyle")
            ProfileViewLabelStyles.StationElevationLabelStyles = make("ProfileViewStationElevationLabelStyle")
            StructureLabelStyles.LabelStyles = make("StructureLabelStyle")
            SurfaceLabelStyles.ContourLabelStyles = make("SurfaceContourLabelStyle")
            SurfaceLabelStyles.SlopeLabelStyles = make("SurfaceSlopeLabelStyle")
            SurfaceLabelStyles.SpotElevationLabelStyles = make("SurfaceSpotElevationLabelStyle")
        End Sub
    End Class

    ''' <summary>
    ''' These collection properties are settable here so LabelStylesRoot can fill them; Civil 3D
    ''' exposes its label style collections read-only.
    ''' </summary>
    Public Class ParcelLabelStylesRoot
        Public Property AreaLabelStyles As StyleCollection
        Public Property CurveLabelStyles As StyleCollection
        Public Property LineLabelStyles As StyleCollection
    End Class

    Public Class PipeLabelStylesRoot
        Public Property CrossSectionLabelStyles As StyleCollection
        Public Property PlanProfileLabelStyles As StyleCollection
    End Class

    Public Class ProfileViewLabelStylesRoot
        Public Property DepthLabelStyles As StyleCollection
        Public Property StationElevationLabelStyles As StyleCollection
    End Class

    Public Class StructureLabelStylesRoot
        Public Property LabelStyles As StyleCollection
    End Class

    Public Class SurfaceLabelStylesRoot
        Public Property ContourLabelStyles As StyleCollection
        Public Property SlopeLabelStyles As StyleCollection
        Public Property SpotElevationLabelStyles As StyleCollection
    End Class

End Namespace

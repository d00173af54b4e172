' Stand-in for the Civil 3D/AutoCAD API: the civil document and its objects and labels.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles

Namespace Autodesk.Civil.ApplicationServices

    Public NotInheritable Class CivilApplication
        Public Shared ReadOnly Property ActiveDocument As CivilDocument
            Get
                Return Global.Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.CivilDocument
            End Get
        End Property
    End Class

    Public Class CivilDocument
        Private ReadOnly Database As Database
        Public ReadOnly Property Styles As StylesRoot

        Friend Sub New(ByVal db As Database)
            Database = db
            Styles = New StylesRoot(db)
        End Sub

        Public Function GetAlignmentIds() As ObjectIdCollection
            Return Database.IdsOf(GetType(Alignment), Nothing)
        End Function

        Public Function GetSiteIds() As ObjectIdCollection
            Return Database.IdsOf(GetType(Site), Nothing)
        End Function

        Public Function GetPipeNetworkIds() As ObjectIdCollection
            Return Database.IdsOf(GetType(Network), Nothing)
        End Function

        Public Function GetSurfaceIds() As ObjectIdCollection
            Return Database.IdsOf(GetType(Surface), Nothing)
        End Function
    End Class

End Namespace

Namespace Autodesk.Civil.DatabaseServices

    Public MustInherit Class Entity
        Inherits Global.Autodesk.AutoCAD.DatabaseServices.Entity

        Friend Overrides ReadOnly Property StyleKeys As String()
            Get
                Return {"StyleId"}
            End Get
        End Property

        Public Property StyleId As ObjectId
            Get
                Return GetId("StyleId")
            End Get
            Set(ByVal value As ObjectId)
                SetId("StyleId", value)
            End Set
        End Property

        Protected Function ChildIds(ByVal type As Type) As ObjectIdCollection
            Return Database.IdsOf(type, Me)
        End Function
    End Class

    Public Class Alignment
        Inherits Entity

        Public Function GetProfileIds() As ObjectIdCollection
            Return ChildIds(GetType(Profile))
        End Function

        Public Function GetProfileViewIds() As ObjectIdCollection
            Return ChildIds(GetType(ProfileView))
        End Function

        Public Function GetSampleLineGroupIds() As ObjectIdCollection
            Return ChildIds(GetType(SampleLineGroup))
        End Function
    End Class

    Public Class Site
        Inherits Entity

        Public Function GetFeatureLineIds() As ObjectIdCollection
            Return ChildIds(GetType(FeatureLine))
        End Function

        Public Function GetParcelIds() As ObjectIdCollection
            Return ChildIds(GetType(Parcel))
        End Function
    End Class

    Public Class Network
        Inherits Entity

        Public Function GetPipeIds() As ObjectIdCollection
            Return ChildIds(GetType(Pipe))
        End Function

        Public Function GetStructureIds() As ObjectIdCollection
            Return ChildIds(GetType([Structure]))
        End Function
    End Class

    Public Class SampleLineGroup
        Inherits Entity

        Public Function GetSampleLineIds() As ObjectIdCollection
            Return ChildIds(GetType(SampleLine))
        End Function
    End Class

    Public Class SampleLine
        Inherits Entity

        Public Function GetSectionIds() As ObjectIdCollection
            Return ChildIds(GetType(Section))
        End Function

        Public Function GetSectionViewIds() As ObjectIdCollection
            Return ChildIds(GetType(SectionView))
        End Function
    End Class

    Public Class Parcel
        Inherits Entity

        Public Function GetAvailableParcelAreaLabelIds() As ObjectIdCollection
            Return ChildIds(GetType(ParcelAreaLabel))
        End Function
    End Class

    ''' <summary>
    ''' This and the other empty classes below carry only StyleId from Entity, whereas the Civil 3D
    ''' classes of these names expose many further members.
    ''' </summary>
    Public Class FeatureLine
        Inherits Entity
    End Class

    Public Class Pipe
        Inherits Entity
    End Class

    Public Class Profile
        Inherits Entity
    End Class

    Public Class ProfileView
        Inherits Entity
    End Class

    Public Class Section
        Inherits Entity
    End Class

    Public Class SectionView
        Inherits Entity
    End Class

    Public Class [Structure]
        Inherits Entity
    End Class

    Public MustInherit Class Surface
        Inherits Entity
    End Class

    Public Class TinSurface
        Inherits Surface
    End Class

    Public MustInherit Class Label
        Inherits Entity
    End Class

    Public Class GeneralSegmentLabel
        Inherits Label

        Friend Overrides ReadOnly Property StyleKeys As String()
            Get
                Return {"CurveLabelStyleId", "LineLabelStyleId"}
            End Get
        End Property

        Public Property CurveLabelStyleId As ObjectId
            Get
                Return GetId("CurveLabelStyleId")
            End Get
            Set(ByVal value As ObjectId)
                SetId("CurveLabelStyleId", value)
            End Set
        End Property

        Public Property LineLabelStyleId As ObjectId
            Get
                Return GetId("LineLabelStyleId")
            End Get
            Set(ByVal value As ObjectId)
                SetId("LineLabelStyleId", value)
            End Set
        End Property
    End Class

    Public Class SurfaceContourLabelGroup
        Inherits Label

        Friend Overrides ReadOnly Property StyleKeys As String()
            Get
                Return {"MajorContourLabelStyleId", "MinorContourLabelStyleId", "UserContourLabelStyleId"}
            End Get
        End Property

        Public Property MajorContourLabelStyleId As ObjectId
            Get
                Return GetId("MajorContourLabelStyleId")
            End Get
            Set(ByVal value As ObjectId)
                SetId("MajorContourLabelStyleId", value)
            End Set
        End Property

        Public Property MinorContourLabelStyleId As ObjectId
            Get
                Return GetId("MinorContourLabelStyleId")
            End Get
            Set(ByVal value As ObjectId)
                SetId("MinorContourLabelStyleId", value)
            End Set
        End Property

        Public Property UserContourLabelStyleId As ObjectId
            Get
                Return GetId("UserContourLabelStyleId")
            End Get
            Set(ByVal value As ObjectId)
                SetId("UserContourLabelStyleId", value)
            End Set
        End Property
    End Class

    Public Class NoteLabel
        Inherits Label
    End Class

    Public Class ParcelAreaLabel
        Inherits Label
    End Class

    Public Class PipeSectionLabel
        Inherits Label
    End Class

    Public Class PipeLabel
        Inherits Label
    End Class

    Public Class PipeProfileLabel
        Inherits Label
    End Class

    Public Class ProfileViewDepthLabel
        Inherits Label
    End Class

    Public Class StationElevationLabel
        Inherits Label
    End Class

    Public Class StructureLabel
        Inherits Label
    End Class

    Public Class StructureProfileLabel
        Inherits Label
    End Class

    Public Class StructureSectionLabel
        Inherits Label
    End Class

    Public Class SurfaceSlopeLabel
        Inherits Label
    End Class

    Public Class SurfaceElevationLabel
        Inherits Label
    End Class

End Namespace

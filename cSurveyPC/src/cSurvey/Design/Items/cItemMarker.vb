Namespace cSurveyPC.cSurvey.Design.Items
    ''' <summary>
    ''' A cross-section marker: a point of the design drawn as a crossed ring.
    ''' </summary>
    Public Class cItemMarker
        Inherits cItem

        ' Order follows cboPropCrossSectionMarkerArrowSize.
        Public Enum ArrowSizeEnum
            Small = 0
            Medium = 1
            Large = 2
        End Enum

        ' When not enabled the arrows keep their default (Medium) size.
        Public Property ArrowSizeEnabled As Boolean
        ''' <summary>
        ''' Kept and saved even while ArrowSizeEnabled is off, so turning it back on restores the
        ''' chosen size.
        ''' </summary>
        Public Property ArrowSize As ArrowSizeEnum = ArrowSizeEnum.Medium

        Public Sub New(Survey As cSurvey, Design As cDesign, Layer As cLayer)
            MyBase.New(Survey, Design, Layer, cIItem.cItemTypeEnum.CrossSectionMarker, cIItem.cItemCategoryEnum.None)
        End Sub

        Public Overrides ReadOnly Property CanBeResized As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanBeRotated As Boolean
            Get
                Return False
            End Get
        End Property

        Friend Overrides Sub Paint(Graphics As Graphics, Options As cOptions, Wireframe As Color?)
            ' A marker without a point draws nothing.
            If Points.Count = 0 Then Exit Sub
            Dim p As cPoint = Points.First
            ' The arms stick out past the ring by 0.2 times (size index + 1): 0.2 for Small, 0.4
            ' for Medium and 0.6 for Large. So a Large cross is 1 + 2×0.6 = 2.2 wide across a ring
            ' of diameter 1.
            Dim a As Single = 0.2F * (1 + If(ArrowSizeEnabled, CInt(ArrowSize), CInt(ArrowSizeEnum.Medium)))
            ' A wireframe colour, when given, replaces the pen colour; the pen width stays the
            ' same.
            Using oPen As New Pen(If(Wireframe, Pen.Color), Pen.Width)
                Graphics.DrawEllipse(oPen, p.X - 0.5F, p.Y - 0.5F, 1, 1)
                Graphics.DrawLine(oPen, p.X - 0.5F - a, p.Y, p.X + 0.5F + a, p.Y)
                Graphics.DrawLine(oPen, p.X, p.Y - 0.5F - a, p.X, p.Y + 0.5F + a)
            End Using
        End Sub

        Friend Overrides Sub SaveTo(Element As Xml.XmlElement)
            MyBase.SaveTo(Element)
            modDesignXml.SetAttr(Element, "arrowsizeenabled", ArrowSizeEnabled)
            modDesignXml.SetAttr(Element, "arrowsize", CInt(ArrowSize))
        End Sub

        Friend Overrides Sub LoadFrom(Element As Xml.XmlElement)
            MyBase.LoadFrom(Element)
            ArrowSizeEnabled = modDesignXml.GetBool(Element, "arrowsizeenabled")
            ' A file without the attribute loads as Medium, the same size Paint uses while the
            ' size is disabled.
            ArrowSize = CType(modDesignXml.GetInt(Element, "arrowsize", ArrowSizeEnum.Medium), ArrowSizeEnum)
        End Sub
    End Class
End Namespace

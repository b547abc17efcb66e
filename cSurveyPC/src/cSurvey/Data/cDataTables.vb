Imports System.Xml

Namespace cSurveyPC.cSurvey.Data
    ''' <summary>
    ''' The survey's user-defined data fields: those of shots and those of design items.
    ''' </summary>
    Public Class cDataTables
        ''' <summary>
        ''' The fields defined for shots, saved under "segments".
        ''' </summary>
        Private oSegments As New cDataFields
        ''' <summary>
        ''' The fields defined for design items, saved under "designitems".
        ''' </summary>
        Private oDesignItems As New cDataFields

        Public ReadOnly Property Segments As cDataFields
            Get
                Return oSegments
            End Get
        End Property

        Public ReadOnly Property DesignItems As cDataFields
            Get
                Return oDesignItems
            End Get
        End Property

        Friend Sub SaveTo(Parent As XmlElement)
            Dim oXml As XmlDocument = Parent.OwnerDocument
            Dim oElement As XmlElement = Parent.AppendChild(oXml.CreateElement("datatables"))
            ' AppendChild returns the new child, so each collection writes its fields straight
            ' into its own element.
            oSegments.SaveTo(oElement.AppendChild(oXml.CreateElement("segments")))
            oDesignItems.SaveTo(oElement.AppendChild(oXml.CreateElement("designitems")))
        End Sub

        Friend Sub LoadFrom(Parent As XmlElement)
            ' The parent must have a "datatables" child containing "segments" and "designitems"
            ' children. If any is missing, Nothing is passed on or dereferenced and the load
            ' throws.
            Dim oElement As XmlElement = Parent("datatables")
            ' The collections are not cleared first, so loading into tables that already have
            ' fields merges them by name.
            oSegments.LoadFrom(oElement("segments"))
            oDesignItems.LoadFrom(oElement("designitems"))
        End Sub
    End Class
End Namespace

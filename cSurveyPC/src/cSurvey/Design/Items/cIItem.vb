Namespace cSurveyPC.cSurvey.Design.Items
    Public Interface cIItem
        ''' <summary>
        ''' The item kind each item class passes to its base constructor. For example, FreeHandLine
        ''' comes from cItemFreeHandLine and Image from cItemImage.
        ''' </summary>
        Enum cItemTypeEnum
            None = 0
            Segment = 1
            Trigpoint = 2
            FreeHandLine = 3
            Sign = 4
            Text = 5
            Image = 6
            Clipart = 7
            Legend = 8
            Sketch = 9
            CrossSectionMarker = 10
            Items = 11
            Group = 12
        End Enum

        ''' <summary>
        ''' Given when an item is built. cItemFreeHandLine defaults it to None.
        ''' </summary>
        Enum cItemCategoryEnum
            None = 0
            Border = 1
            Sign = 2
        End Enum
    End Interface
End Namespace

Imports DevComponents.DotNetBar

Partial Public Class AppFixture

    ''' <summary>The strip item that shows an item of a ribbon, bar or panel (the library shows each item as one).</summary>
    Friend Shared Function Tool(ByVal item As BaseItem) As ToolStripItem
        Return CType(GetType(BaseItem).GetField("_tool", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(item), ToolStripItem)
    End Function

End Class

''' <summary>
''' A line drawn on the polar diagram, kept in lstLines (emptied on each refresh).
''' </summary>
Friend Class ALine
End Class

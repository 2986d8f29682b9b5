''' <summary>
''' The client and seller boxes of the DAV merge that frm_PesqEntidades fills for the callers
''' "frm_Mesclar_Dav_Cliente" and "frm_Mesclar_Dav_Vendedor". No file opens this window: only
''' the members the search writes are here. Written from its callers.
''' </summary>
Public Class frm_Mesclar_Dav

End Class

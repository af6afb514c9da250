Partial Public Class Producer1

    '''<summary>
    '''HyperLink3 control
    '''</summary>
    Protected WithEvents HyperLink3 As System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''HyperLink5 control
    '''</summary>
    Protected WithEvents HyperLink5 As System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''HyperLink7 control
    '''</summary>
    Protected WithEvents HyperLink7 As System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''HyperLink8 control
    '''</summary>
    Protected WithEvents HyperLink8 As System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''HyperLink2 control
    '''</summary>
    Protected WithEvents HyperLink2 As System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''HyperLink4 control
    '''</summary>
    Protected WithEvents HyperLink4 As System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''HyperLink1 control
    '''</summary>
    Protected WithEvents HyperLink1 As System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''HyperLink9 control
    '''</summary>
    Protected WithEvents HyperLink9 As System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''Image3 control
    '''</summary>
    Protected WithEvents Image3 As System.Web.UI.WebControls.Image

    '''<summary>
    '''Panel1 control
    '''</summary>
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel

    '''<summary>
    '''lblMasters control
    '''</summary>
    Protected WithEvents lblMasters As System.Web.UI.WebControls.Label
End Class

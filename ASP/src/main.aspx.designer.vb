Partial Public Class main

    '''<summary>
    '''Label_DataSize 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Label_DataSize As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label_LogSize 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Label_LogSize As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label_Date 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Label_Date As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label_Count 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Label_Count As Global.System.Web.UI.WebControls.Label

End Class

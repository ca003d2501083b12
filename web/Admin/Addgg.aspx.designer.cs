public partial class Admin_Addgg {
    protected CuteEditor.Editor editBody;
}

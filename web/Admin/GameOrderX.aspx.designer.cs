public partial class Admin_GameOrderX {
    protected CuteEditor.Editor editAgreeBody;
}

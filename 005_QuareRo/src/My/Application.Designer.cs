namespace QuareRo.My
{

    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("MyTemplate", "8.0.0.0")]
    [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
    internal class MyApplication : global::Microsoft.VisualBasic.ApplicationServices.ApplicationBase {

        /// <summary>
        /// Empty on purpose: all behaviour comes from the ApplicationBase base class.
        /// </summary>
        public MyApplication() {
        }
    }
}

using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Runtime.CompilerServices;

namespace Installer.My;

[EditorBrowsable(EditorBrowsableState.Never)]
[GeneratedCode("MyTemplate", "8.0.0.0")]
internal class MyApplication : Microsoft.VisualBasic.ApplicationServices.ApplicationBase
{
    [DebuggerNonUserCode]
    public MyApplication()
    {
    }
}

using System.Windows.Forms;
using Game_PluginAPI;
using IWshRuntimeLibrary;
using Microsoft.CSharp.RuntimeBinder;
using File = System.IO.File;

namespace GameEngine
{
    public partial class mainForm : Form
    {
    }
}

namespace LorroTro.AppLauncher.Server
{
    using System.ServiceModel;
    using System.Windows.Forms;
    using LorroTro.AutomationInterface.Contract;

    /// <summary>
    /// Never shown; it owns the service host for as long as the application runs.
    /// </summary>
    public partial class Form1 : Form
    {
        private readonly ServiceHost host;

        public Form1()
        {
            InitializeComponent();
            // The binding is read from App.config; the client builds the same named binding.
            host = new ServiceHost(typeof(AutomationInterfaceService));
            host.AddServiceEndpoint(typeof(IAutomationInterfaceService), new NetTcpBinding("customTcpBinding"), "net.tcp://localhost:7788/Launch");
            host.Open();
        }
    }
}

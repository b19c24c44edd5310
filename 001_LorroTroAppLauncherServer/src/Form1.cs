namespace LorroTro.AppLauncher.Server
{
    using System;
    using System.Net.Sockets;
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
            try
            {
                host.Open();
            }
            catch (Exception e) when (e is AddressAlreadyInUseException || e is SocketException)
            {
                // Mono lists other Mono processes under its own name, so Program.Main's check
                // for a second copy does not see the first one; the port it holds does.
                Environment.Exit(0);
            }
        }
    }
}

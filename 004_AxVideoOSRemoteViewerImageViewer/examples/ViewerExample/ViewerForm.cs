using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using AxVideoOS.RemoteViewer.AudioPlayerActiveXSmartClient;
using AxVideoOS.RemoteViewer.ImageViewerActiveXSmartClient;

namespace ViewerExample
{
    /// <summary>
    /// Shows a camera's live video in AxImageViewer and plays the camera's audio through
    /// AxAudioPlayerActiveXImpl. Both ActiveX controls must be installed (Windows).
    /// </summary>
    internal class ViewerForm : Form
    {
        private readonly AxImageViewer viewer = new AxImageViewer();
        private readonly AxAudioPlayerActiveXImpl audio = new AxAudioPlayerActiveXImpl();
        private readonly Label status = new Label();
        private readonly string server, user, password, camera, audioSource;
        private readonly short port;

        private ViewerForm(string[] args)
        {
            server = args[0];
            // The controls take the port as a short: ports above 32767 keep their 16 bits.
            port = unchecked((short)ushort.Parse(args[1]));
            user = args[2];
            password = args[3];
            camera = args[4];
            audioSource = args[5];

            Text = camera;
            ClientSize = new Size(640, 500);
            ((ISupportInitialize)viewer).BeginInit();
            ((ISupportInitialize)audio).BeginInit();
            viewer.Dock = DockStyle.Fill;
            audio.Size = new Size(1, 1);
            status.Dock = DockStyle.Bottom;
            Controls.Add(viewer);
            Controls.Add(audio);
            Controls.Add(status);
            ((ISupportInitialize)viewer).EndInit();
            ((ISupportInitialize)audio).EndInit();

            viewer.onConnectResponseReceived += OnConnectResponse;
            viewer.onConnectionLost += (s, e) => status.Text = "Connection to " + camera + " lost";
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            viewer.Init();
            viewer.SetOnConnectResponseReceivedEventStatus(1);
            viewer.SetOnConnectionLostEventStatus(1);
            viewer.Connect(user, password, server, port, camera);
            status.Text = "Connecting to " + camera + " on " + server + "...";

            audio.Init();
            if (audio.Connect(user, password, server, port, audioSource))
            {
                audio.LiveStart();
            }
        }

        private void OnConnectResponse(object sender, _DImageViewerEvents_onConnectResponseReceivedEvent e)
        {
            if (e.bConnectionGranted != 0)
            {
                viewer.LiveStart();
                status.Text = "Live: " + camera;
            }
            else
            {
                status.Text = "Not connected: " + viewer.GetConnectError();
            }
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            viewer.Close();
            audio.Close();
            base.OnFormClosing(e);
        }

        [STAThread]
        private static void Main(string[] args)
        {
            if (args.Length != 6)
            {
                Console.Error.WriteLine("usage: ViewerExample <server> <port> <user> <password> <camera name> <audio source GUID>");
                return;
            }
            Application.EnableVisualStyles();
            Application.Run(new ViewerForm(args));
        }
    }
}

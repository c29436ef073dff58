using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Text.RegularExpressions;
using Xunit;

namespace My4865BConfig.Tests
{
    // Runs the tool's own Main, as mono runs it, against the unit's web-server stand-in on 127.0.0.1.
    public class ConfigToolTests
    {
        static int FreePort()
        {
            TcpListener listener = new TcpListener( IPAddress.Loopback, 0 );
            listener.Start();
            int port = ( (IPEndPoint) listener.LocalEndpoint ).Port;
            listener.Stop();
            return port;
        }

        // Runs the tool with the address of a fresh stand-in unit on a free port, then the arguments.
        static int RunAgainstUnit( out string output, params string[] args )
        {
            int port = FreePort();
            string server = Path.Combine( AppDomain.CurrentDomain.BaseDirectory, "UnitWebServer.exe" );
            Process unit = Process.Start( new ProcessStartInfo( "mono", server + " " + port ) { UseShellExecute = false, RedirectStandardOutput = true } );
            try
            {
                unit.StandardOutput.ReadLine();
                string[] withAddress = new string[ args.Length + 1 ];
                withAddress[ 0 ] = "127.0.0.1:" + port;
                args.CopyTo( withAddress, 1 );
                return Run( out output, withAddress );
            }
            finally
            {
                unit.Kill();
            }
        }

        static int Run( out string output, params string[] args )
        {
            TextWriter console = Console.Out;
            StringWriter writer = new StringWriter();
            // Main writes to Console.Out, so swapping it for a StringWriter captures everything
            // the tool prints.
            Console.SetOut( writer );
            try
            {
                return (int) Assembly.Load( "_4865BConfig" ).EntryPoint.Invoke( null, new object[] { args } );
            }
            finally
            {
                Console.SetOut( console );
                // Line endings are normalised so that assertions written with \n hold where the
                // console writes \r\n.
                output = writer.ToString().Replace( "\r\n", "\n" );
            }
        }

        [Fact]
        public void PostSendsTheSettingsThenDescribesAndRebootsTheUnit()
        {
            string output;
            Assert.Equal( 0, RunAgainstUnit( out output, "POST", "--ip=10.0.0.2", "--name=a=b" ) );
            Assert.Contains( "2 settings received, saved to flash", output );
            Assert.Contains( "OK\nip=10.0.0.2\nname=a=b\n", output );
            Assert.Contains( "Rebooting with 2 saved settings", output );
        }

        [Fact]
        public void GetSendsTheSettingsAsQueryStrings()
        {
            string output;
            Assert.Equal( 0, RunAgainstUnit( out output, "GET", "--ip=10.0.0.2", "--name=a=b" ) );
            Assert.Contains( "/?ip=10.0.0.2&name=a=b&flash=flash\nOK\n2 settings received, saved to flash", output );
            Assert.Contains( "/?DESC\nOK\nip=10.0.0.2\nname=a=b\n", output );
            Assert.Contains( "/?REBOOT=1\nOK\nRebooting with 2 saved settings", output );
        }

        [Fact]
        public void ArgumentsAreChecked()
        {
            string output;
            Assert.Equal( 1, Run( out output, "127.0.0.1", "POST" ) );
            Assert.Contains( "Usage: _4865BConfig", output );
            Assert.Equal( 2, Run( out output, "127.0.0.1", "PUT", "--ip=10.0.0.2" ) );
            Assert.Contains( "should be GET or POST", output );
            Assert.Equal( 0, RunAgainstUnit( out output, "post", "ip=10.0.0.3", "--gpib", "--gpib=5" ) );
            Assert.Contains( "OK\n1 settings received", output );
            Assert.Contains( "OK\ngpib=5\n\n", output );
        }

        [Fact]
        public void AFailedRequestIsPrintedAndTheNextOneIsSent()
        {
            string output;
            // Nothing listens on this port, yet the tool still exits with 0 after attempting all
            // three requests.
            Assert.Equal( 0, Run( out output, "127.0.0.1:" + FreePort(), "GET", "--ip=10.0.0.2" ) );
            // Each of the three requests prints its proxy line, then an error where the status would be.
            Assert.Equal( 3, Regex.Matches( output, "Proxy: [^\n]*\n(?!OK\n)[^\n]+\n" ).Count );
        }
    }
}

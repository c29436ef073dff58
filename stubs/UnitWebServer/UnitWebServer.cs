// Stand-in for the 4865B unit's built-in web configuration server, for trying and testing the
// config tool (_4865BConfig) on this machine: the unit itself can't be had here.
// Usage: UnitWebServer PORT   (listens on http://127.0.0.1:PORT/ until it is stopped)
// It takes name=value pairs from a GET query string or a POSTed form body and keeps them;
// flash=flash saves the settings held, DESC answers them one name=value a line, and REBOOT=1
// restarts the unit with its saved settings only.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Text;

namespace UnitWebServer
{
    class UnitWebServer
    {
        static Dictionary<string, string> settings = new Dictionary<string, string>();
        static Dictionary<string, string> saved = new Dictionary<string, string>();

        static void Main( string[] args )
        {
            HttpListener listener = new HttpListener();
            listener.Prefixes.Add( "http://127.0.0.1:" + args[0] + "/" );
            listener.Start();
            Console.WriteLine( "Listening on http://127.0.0.1:{0}/", args[0] );

            while ( true )
            {
                HttpListenerContext context = listener.GetContext();
                string data;
                if ( context.Request.HttpMethod == "POST" )
                {
                    data = new StreamReader( context.Request.InputStream ).ReadToEnd();
                }
                else
                {
                    int query = context.Request.RawUrl.IndexOf( '?' );
                    data = ( query < 0 ) ? string.Empty : context.Request.RawUrl.Substring( query + 1 );
                }

                byte[] answer = Encoding.UTF8.GetBytes( Answer( data ) );
                context.Response.ContentType = "text/plain";
                context.Response.ContentLength64 = answer.Length;
                context.Response.OutputStream.Write( answer, 0, answer.Length );
                context.Response.Close();
            }
        }

        static string Answer( string data )
        {
            if ( data == "DESC" )
            {
                StringBuilder desc = new StringBuilder();
                foreach ( KeyValuePair<string, string> setting in settings )
                    desc.Append( setting.Key + "=" + setting.Value + "\n" );
                return desc.ToString();
            }
            if ( data == "REBOOT=1" )
            {
                settings = new Dictionary<string, string>( saved );
                return "Rebooting with " + saved.Count + " saved settings\n";
            }

            int received = 0;
            bool flash = false;
            foreach ( string pair in data.Split( '&' ) )
            {
                string[] nameValue = pair.Split( new char[] { '=' }, 2 );
                if ( nameValue.Length < 2 )
                    continue;
                if ( pair == "flash=flash" )
                {
                    flash = true;
                    continue;
                }
                settings[ nameValue[ 0 ] ] = nameValue[ 1 ];
                received++;
            }
            if ( flash )
                saved = new Dictionary<string, string>( settings );
            return received + " settings received" + ( flash ? ", saved to flash\n" : "\n" );
        }
    }
}

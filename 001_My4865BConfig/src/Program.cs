using System;
using System.Net;
using System.Text;
using System.IO;

namespace My4865BConfig
{
    class Program
    {
        /// <summary>
        /// Sends postData as a form-encoded body to strURL and prints the status description and
        /// the response body. Every failure is caught and printed, so the caller never sees an
        /// exception and carries on with its next request.
        /// </summary>
        static void doPost( string strURL, string postData )
        {
            WebResponse response = null;
            try 
            {
                // Disable the Expect: 100 Continue behaviour for every HttpWebRequest instance.
                ServicePointManager.Expect100Continue = false;

                // Create a request using a URL that can receive a post.
                WebRequest request = WebRequest.Create( strURL );
                // Report the proxy that would be used, then bypass it.
                IWebProxy proxy = request.Proxy;
                if ( proxy != null )
                {
                    Console.WriteLine( "Proxy: {0}", proxy.GetProxy( request.RequestUri ) );
                }
                else
                {
                    Console.WriteLine( "Proxy is null; no proxy will be used" );
                }
                // The proxy is reported before it is cleared, so the printed proxy is not the one
                // used; the request always goes straight to the device.
                request.Proxy = null;
                // Set the Method property of the request to POST.
                request.Method = "POST";
                // Create POST data and convert it to a byte array.
                byte[] byteArray = Encoding.UTF8.GetBytes( postData );
                // Set the ContentLength property of the WebRequest.
                request.ContentLength = byteArray.Length;
                // Set the ContentType property of the WebRequest.
                request.ContentType = "application/x-www-form-urlencoded";

                // Get the request stream.
                Stream dataStream = request.GetRequestStream();
                // Write the data to the request stream.
                dataStream.Write( byteArray, 0, byteArray.Length );
                // Close the Stream object.
                dataStream.Close();

                // Get the response.
                response = request.GetResponse();
                // Display the status.
                Console.WriteLine( ( (HttpWebResponse) response ).StatusDescription );

                // Get the stream containing content returned by the server.
                dataStream = response.GetResponseStream();
                // Open the stream using a StreamReader for easy access.
                StreamReader reader = new StreamReader( dataStream );
                // Read the content.
                string responseFromServer = reader.ReadToEnd();

                // Display the content.
                Console.WriteLine( responseFromServer );

                // Clean up the streams.
                reader.Close();
                dataStream.Close();
                response.Close();
            }
            catch( Exception e ){
                // An error status comes as a WebException that holds the response; either
                // response is closed here, which closes its stream too.
                if ( response == null && e is WebException ) response = ( (WebException) e ).Response;
                if ( response != null ) response.Close();
                
                // report the exception message and any inner exception message
                string exc_msg = e.Message;
                // The inner message is added only when it holds text, so an empty inner message
                // adds no blank line.
                if ( (e.InnerException != null) && ( !string.IsNullOrEmpty(e.InnerException.Message) ) ) { 
                  exc_msg += Environment.NewLine + e.InnerException.Message;
                }
                
                Console.WriteLine( exc_msg );
            }

        }
        
        /// <summary>
        /// Sends getData as the query string after "?", so getData must already be in query form.
        /// Results and errors are handled as in doPost.
        /// </summary>
        static void doGet( string strURL, string getData )
        {
            WebResponse response = null;
            try 
            {
                // Disable the Expect: 100 Continue behaviour for every HttpWebRequest instance.
                ServicePointManager.Expect100Continue = false;

                // Create a request using a URL that can receive a get.
                WebRequest request = WebRequest.Create( strURL + "?" + getData);
                // Set the Method property of the request to GET.
                request.Method = "GET";
                // Set the ContentType property of the WebRequest.
                request.ContentType = "application/x-www-form-urlencoded";
                // Report the proxy that would be used, then bypass it.
                IWebProxy proxy = request.Proxy;
                if ( proxy != null )
                {
                    Console.WriteLine( "Proxy: {0}", proxy.GetProxy( request.RequestUri ) );
                }
                else
                {
                    Console.WriteLine( "Proxy is null; no proxy will be used" );
                }
                request.Proxy = null;

                // Get the response.
                response = request.GetResponse();
                // Display the status.
                Console.WriteLine( ( (HttpWebResponse) response ).StatusDescription );

                // Get the stream containing content returned by the server.
                Stream dataStream = response.GetResponseStream();
                // Open the stream using a StreamReader for easy access.
                StreamReader reader = new StreamReader( dataStream );
                // Read the content.
                string responseFromServer = reader.ReadToEnd();

                // Display the content.
                Console.WriteLine( responseFromServer );

                // Clean up the streams.
                reader.Close();
                dataStream.Close();
                response.Close();
            }
            catch( Exception e ){
                // An error status comes as a WebException that holds the response; either
                // response is closed here, which closes its stream too.
                if ( response == null && e is WebException ) response = ( (WebException) e ).Response;
                if ( response != null ) response.Close();

                // report the exception message and any inner exception message
                string exc_msg = e.Message;
                if ( (e.InnerException != null) && ( !string.IsNullOrEmpty(e.InnerException.Message) ) ) { 
                  exc_msg += Environment.NewLine + e.InnerException.Message;
                }

                Console.WriteLine( exc_msg );
            }

        }
        
        /// <summary>
        /// Returns 1 when fewer than three arguments are given, 2 for a method other than GET or
        /// POST, and 0 otherwise. It returns 0 even when a request fails, because both senders
        /// swallow their errors.
        /// </summary>
        static int Main( string[] args )
        {
            //get the number of arguments and check
            //1) at least IP = args[0], method = args[1] , params = args[2] ...

            string baseURIstring = string.Empty;
            
            //parameters must begin from arg 2
            if ( args.Length <= 2 )
            {
                Console.WriteLine( "Usage: _4865BConfig 4865B_IPAddress HTTP_METHOD --param=value " );
                return( 1 );
            }
            
            baseURIstring = "http://" + args[0];
            if ( !( baseURIstring.EndsWith( "/" ) ) )
            {
                baseURIstring = baseURIstring + "/";
            }
            
            // The method comparison ignores case, so "post" and "Post" pass; the same upper-cased
            // test later picks doGet or doPost.
            string method = args[1];
            if ( (method.ToUpper().CompareTo( "GET" ) != 0) && (method.ToUpper().CompareTo( "POST" ) != 0 ) )
            {
                Console.WriteLine( "The specified HTTP_METHOD is not valid, should be GET or POST" );
                return( 2 );
            }
            
            string parametersString = string.Empty;
            
            // Only arguments that start with "--" and contain "=" are kept; any other argument is
            // skipped silently. The prefix and the split are done on the trimmed text.
            for ( short i = 2; i < args.Length; i++ ) 
            {
                 string curArg = args[i].Trim();
                 if ( (curArg.StartsWith( "--" ) ) && ( curArg.Contains( "=" ) ) )
                 {
                
                    curArg = curArg.Substring( 2 );
                
                    // The split is limited to two parts, so a value may itself hold '='. For
                    // example "--a=b=c" sends "a=b=c". Names and values are joined as given, with
                    // no URL encoding.
                    string [] parseArg = curArg.Split( new char[] { '=' }, 2 );
                    string argName = parseArg[ 0 ];
                    string argValue = parseArg[ 1 ];
                    
                    if ( string.IsNullOrEmpty( parametersString ) == false )
                        parametersString += "&";

                    parametersString = parametersString + argName + "=" + argValue;
                 }
            }

            //add flash=flash to data to be sent
            parametersString = parametersString + "&flash=flash";

            // Call doGet or doPost with the URL
            if ( method.ToUpper().CompareTo( "GET" ) == 0 )
                doGet( baseURIstring, parametersString );
            else if ( method.ToUpper().CompareTo( "POST" ) == 0 )
                doPost( baseURIstring, parametersString );

            //desc after set
            parametersString = "DESC";

            // Call doGet or doPost with the URL
            if ( method.ToUpper().CompareTo( "GET" ) == 0 )
                doGet( baseURIstring, parametersString );
            else if ( method.ToUpper().CompareTo( "POST" ) == 0 )
                doPost( baseURIstring, parametersString );

            //reboot after desc
            parametersString = "REBOOT=1";

            // Call doGet or doPost with the URL
            if ( method.ToUpper().CompareTo( "GET" ) == 0 )
                doGet( baseURIstring, parametersString );
            else if ( method.ToUpper().CompareTo( "POST" ) == 0 )
                doPost( baseURIstring, parametersString );

            
            return( 0 );
        }
    }
}

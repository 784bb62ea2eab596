/// <summary>
/// Descriptions of download and HTTP error codes.
/// </summary>
static class ErrorMessages
{
    /// <summary>
    /// Maps a numeric code to a description. The negative URL moniker codes and 449 are looked up
    /// through StringTable.ResolveString with fixed keys, the listed 4xx and 5xx HTTP codes get
    /// literal English text, and any other value falls through the switch untouched. Both kinds of
    /// code can share one int parameter because the negative and positive ranges cannot collide.
    /// </summary>
    public static string GetErrorMessage(int statusCode) 
    {
        // This stays empty unless a case matches, so an unlisted code such as 200, 302 or 416
        // comes back as an empty string rather than null or an exception. A caller can check the
        // result's length to tell a known code from an unknown one.
        string statusCodeDescription = string.Empty;
        
        // Each case assigns and then breaks, so at most one description is chosen and nothing
        // falls through from one case into the next.
        switch (statusCode)
        {
            //URL moniker errors
            case -2146697214:
            {
                // These descriptions are not literals. Each one comes from
                // StringTable.ResolveString with its own key, so the text depends on that table,
                // and each key must stay paired with its code if cases are added, removed or
                // reordered.
                statusCodeDescription = StringTable.ResolveString(-1508984172);
                break;
            }
            case -2146697213:
            {
                statusCodeDescription = StringTable.ResolveString(-1508984140);
                break;
            }
            case -2146697212:
            {
                statusCodeDescription = StringTable.ResolveString(-1508984145);
                break;
            }
            case -2146697211:
            {
                statusCodeDescription = StringTable.ResolveString(-1508984245);
                break;
            }
            case -2146697210:
            {
                statusCodeDescription = StringTable.ResolveString(-1508984301);
                break;
            }
            case -2146697209:
            {
                statusCodeDescription = StringTable.ResolveString(-1508984263);
                break;
            }
            case -2146697208:
            {
                statusCodeDescription = StringTable.ResolveString(-1508983871);
                break;
            }
            case -2146697207:
            {
                statusCodeDescription = StringTable.ResolveString(-1508983832);
                break;
            }
            case -2146697206:
            {
                statusCodeDescription = StringTable.ResolveString(-1508983897);
                break;
            }
            case -2146697205:
            {
                statusCodeDescription = StringTable.ResolveString(-1508983947);
                break;
            }
            case -2146697204:
            {
                statusCodeDescription = StringTable.ResolveString(-1508983960);
                break;
            }
            case -2146697203:
            {
                statusCodeDescription = StringTable.ResolveString(-1508984051);
                break;
            }
            case -2146697202:
            {
                statusCodeDescription = StringTable.ResolveString(-1508984018);
                break;
            }
            case -2146697201:
            {
                statusCodeDescription = StringTable.ResolveString(-1508985630);
                break;
            }
            case -2146697200:
            {
                statusCodeDescription = StringTable.ResolveString(-1508985674);
                break;
            }
            // The run of consecutive codes stops at -2146697200 and resumes here at -2146697196.
            // The values -2146697199 through -2146697197 therefore match no case and return the
            // empty string.
            case -2146697196:
            {
                statusCodeDescription = StringTable.ResolveString(-1508985789);
                break;
            }
            case -2146697195:
            {
                statusCodeDescription = StringTable.ResolveString(-1508985827);
                break;
            }
            case -2146697194:
            {
                statusCodeDescription = StringTable.ResolveString(-1508985824);
                break;
            }
            case -2146697193:
            {
                statusCodeDescription = StringTable.ResolveString(-1508985359);
                break;
            }
            case -2146697192:
            {
                statusCodeDescription = StringTable.ResolveString(-1508985465);
                break;
            }
            // These last three values are spaced 256 apart (-2146696960, -2146696704, -2146696448)
            // instead of running consecutively, so each one is matched only exactly and the values
            // between them return empty.
            case -2146696960:
            {
                statusCodeDescription = StringTable.ResolveString(-1508985435);
                break;
            }
            case -2146696704:
            {
                statusCodeDescription = StringTable.ResolveString(-1508985522);
                break;
            }
            case -2146696448:
            {
                statusCodeDescription = StringTable.ResolveString(-1508985491);
                break;
            }

            //4xx Client Error
            case 400:
            {
                // From here on the HTTP status codes map to fixed literal text, for example
                // GetErrorMessage(404) returns "Document does not exist".
                statusCodeDescription = "Bad request";
                break;
            }
            case 401:
            {
                statusCodeDescription = "Unauthorized";
                break;
            }
            case 402:
            {
                statusCodeDescription = "Payment required";
                break;
            }
            case 403:
            {
                statusCodeDescription = "Forbidden";
                break;
            }
            case 404:
            {
                statusCodeDescription = "Document does not exist";
                break;
            }
            case 405:
            {
                statusCodeDescription = "Method not allowed";
                break;
            }
            case 406:
            {
                statusCodeDescription = "Not acceptable";
                break;
            }
            case 407:
            {
                statusCodeDescription = "Proxy authentication required";
                break;
            }
            case 408:
            {
                statusCodeDescription = "Request timeout";
                break;
            }
            case 409:
            {
                statusCodeDescription = "Conflict";
                break;
            }
            case 410:
            {
                statusCodeDescription = "Gone";
                break;
            }
            case 411:
            {
                statusCodeDescription = "Length required";
                break;
            }
            case 412:
            {
                statusCodeDescription = "Precondition failed";
                break;
            }
            case 413:
            {
                statusCodeDescription = "Request entity too large";
                break;
            }
            case 414:
            {
                statusCodeDescription = "Request URI too long";
                break;
            }
            case 415:
            {
                statusCodeDescription = "Unsupported media type";
                break;
            }
            // 449 is the only positive code whose text is resolved through StringTable instead of
            // a literal. The codes 416 through 448 have no case and return the empty string.
            case 449:
            {
                statusCodeDescription = StringTable.ResolveString(-1508984377);
                break;
            }
            
            //5xx Server Error
            case 500:
            {
                // The 5xx block covers only 500 through 505, so 506 and above return the empty
                // string.
                statusCodeDescription = "Internal Server Error";
                break;
            }
            case 501:
            {
                statusCodeDescription = "Not implemented";
                break;
            }
            case 502:
            {
                statusCodeDescription = "Bad gateway";
                break;
            }
            case 503:
            {
                statusCodeDescription = "Service unavailable";
                break;
            }
            case 504:
            {
                statusCodeDescription = "Gateway timeout";
                break;
            }
            case 505:
            {
                statusCodeDescription = "HTTP version not supported";
                break;
            }
        }//end switch(statusCode)

        // This is the method's single exit. It returns whatever the matched case assigned, or the
        // initial empty value when no case matched.
        return statusCodeDescription;
    }
}

/*
 * Declares an empty application class that keeps ApplicationBase's behaviour unchanged.
 */
using Microsoft.VisualBasic.ApplicationServices;

namespace LMYoutube.My
{
    internal class MyApplication : ApplicationBase
    {
    }
}

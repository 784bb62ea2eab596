using Microsoft.VisualBasic.Devices;

namespace LMYoutube.My
{
    internal class MyComputer : Computer
    {
    }
}

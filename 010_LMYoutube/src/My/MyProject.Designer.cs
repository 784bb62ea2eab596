using System;
using System.Diagnostics;
using Microsoft.VisualBasic.ApplicationServices;

namespace LMYoutube.My
{
    internal sealed class MyProject
    {
        public static MyApplication Application
        {
            [DebuggerStepThrough]
            get
            {
                if (application == null)
                {
                    application = new MyApplication();
                }
                return application;
            }
        }

        public static MyComputer Computer
        {
            [DebuggerStepThrough]
            get
            {
                if (computer == null)
                {
                    computer = new MyComputer();
                }
                return computer;
            }
        }

        public static User User
        {
            [DebuggerStepThrough]
            get
            {
                if (user == null)
                {
                    user = new User();
                }
                return user;
            }
        }

        [ThreadStatic]
        private static MyApplication application;

        [ThreadStatic]
        private static MyComputer computer;

        [ThreadStatic]
        private static User user;
    }
}

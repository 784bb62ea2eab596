using System;

using Microsoft.VisualBasic.ApplicationServices;
using System.Diagnostics;

namespace LMServicePhotogallery.My {
    
    internal sealed class MyProject {
        
        [ThreadStatic]
        private static MyApplication application;
        
        [ThreadStatic]
        private static MyComputer computer;
        
        [ThreadStatic]
        private static User user;
        
        public static MyApplication Application {
            [DebuggerStepThrough]
            get {
                if (application == null)
                    application = new MyApplication();
                return application;
            }
        }
        
        public static MyComputer Computer {
            [DebuggerStepThrough]
            get {
                if (computer == null)
                    computer = new MyComputer();
                return computer;
            }
        }
        
        public static User User {
            [DebuggerStepThrough]
            get {
                if (user == null)
                    user = new User();
                return user;
            }
        }
    }
}

namespace LMServicePhotogallery.My {
    
    internal class MyApplication : global::Microsoft.VisualBasic.ApplicationServices.ApplicationBase {
    }
}

namespace LMServicePhotogallery.My {
    
    internal class MyComputer : global::Microsoft.VisualBasic.Devices.Computer {
    }
}

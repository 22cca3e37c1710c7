/*
 * Defines a nested credentials class whose Username and Password properties each return a fixed
 * string literal, not a value read from configuration or storage.
 */
using System.Web;
using System.Net;

using Ionic.Zip;
using Ionic.Zlib;
using CFDLib.Entities;
using lib_r;

namespace CFDLib
{
    class Authorization
    {
        [System.Reflection.Obfuscation(Feature = "apply to member * when method or constructor: virtualization", Exclude = false)]
        public class ReglasCFDICredentials
        {
            public string Username { get { return "USERNAME_PLACEHOLDER"; } }
            public string Password { get { return "PASSWORD_PLACEHOLDER"; } }
        }
    }
}

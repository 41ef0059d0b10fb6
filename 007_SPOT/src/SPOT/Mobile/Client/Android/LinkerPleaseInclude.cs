using System;
using System.Runtime.CompilerServices;
using Android.Views.Animations;
using Android.Support.V4.Widget;
using Android.Support.V7.Widget;
using Android.Support.V7.View.Menu;
using Android.Support.V4.View;
using SPOT.Mobile.Client.Core;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Android.Code;
using static Android.Support.V7.Widget.Toolbar;
using SPOT.Mobile.Client.Android.UI;
using Android.Support.V7.App;
using Android.Locations;
using Java.Lang;
using HockeyApp.Android;
using AutoMapper;
using System.ComponentModel;
using Firebase.Iid;
using SPOT.AppFramework;

namespace SPOT.Mobile.Client.Android
{
    [SPOT.AppFramework.Preserve(AllMembers = true)]
    public class LinkerPleaseInclude
    {
        public void Include(AutoMapper.Mappers.EnumToEnumMapper grover)
        {
            grover.GetType();
        }

        public void Include(Firebase.Iid.FirebaseInstanceIdService grover)
        {
            //Tell the mono linker to not do anything stupid.
            grover.GetType();
        }

        public void Include(Firebase.Iid.FirebaseInstanceIdReceiver grover)
        {
            //Tell the mono linker to not do anything stupid.
            grover.GetType();
        }

        public void Include(Firebase.Provider.FirebaseInitProvider provider)
        {
            //Tell the mono linker to not do anything stupid.
            provider.GetType();
        }

        public void Include(NullableConverter converter)
        {
            //Tell the mono linker to not do anything stupid.
            converter.GetType();
        }

        public void Include(System.ConsoleColor color)
        {
            System.Console.Write("");
            System.Console.WriteLine("");
            //.NET color 1
            System.Console.ForegroundColor = System.ConsoleColor.Red;
            //.NET color 2
            System.Console.ForegroundColor = System.ConsoleColor.Yellow;
            //.NET color 3
            System.Console.ForegroundColor = System.ConsoleColor.Magenta;
            //.NET color 4
            System.Console.ForegroundColor = System.ConsoleColor.White;

            System.Console.ForegroundColor = System.ConsoleColor.Gray;
            System.Console.ForegroundColor = System.ConsoleColor.DarkGray;

            color = System.Console.ForegroundColor;
        }

    }
}

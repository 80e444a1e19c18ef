/*
 * Plugs a settings function into the host's function framework. The constructor stores the phone
 * and resource interfaces in inherited fields, and the overridden properties supply fixed
 * metadata: text keys, an icon, the DLLs it depends on, and SettingForm as the target form. Two
 * helpers bring up that form, each only when no SettingForm is already open.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

using PriviZo.Windows.Forms;
using PriviZo.Mobile.iPhone;
using PriviZo.SDK.Utility;

namespace PriviZo.Functions.Setting
{
   internal class SettingClass : ndFunInterface
   {
      public SettingClass(iPhoneInterface iphone,ResourceInterface iResource)
	   {
         ndMobile = iphone;
		   ndResource = iResource;
	   }

	  public override bool SingleInstance
	  {
		  get{return true;}
	  }
	  public override bool Model
	  {
		  get{return false;}
	  }
     public override string FunctionText
	   {
	      get{return "Setting.Text";}
	   }
	   public override string FunctionInfo
	   {
	      get{return "Setting.Info";}
	   }
	   public override Image FunctionIcon
	   {
	      get{return Properties.Resources.icon_Setting;}
	   }
     public override string[] DependDlls
     {
       get { return new string[] { @"Dlls\Setting.dll", @"Dlls\Restore.dll", @"Dlls\RssNews.dll", @"Dlls\CallShow.dll" }; }
     }
     public override bool CheckiPhoneConnected
     {
       get { return false; }
     }
     protected override Type TargetForm
	   {
         get { return typeof(SettingForm); }
	   }

     public bool CheckSettingFormExist()
     {
       bool found = false;
       // Matches forms by full type-name string and activates the first one found; returns false
       // when no SettingForm is open.
       foreach (Form f in Application.OpenForms)
       {
         if (f.GetType().FullName == "PriviZo.Functions.Setting.SettingForm")
         {
           f.Activate();
           found = true;
           break;
         }
       }
       return found;
     }

     public void ShowSettingForm()
     {
       try
       {
         // Creates a new form only when none exists; any exception goes only to debug output, so
         // callers see no failure.
         if (Common.CheckFormExist(typeof(SettingForm)) == null)
         {
           // The as cast passes null if ndMobile does not implement iPhoneInterface.
           SettingForm Setting = new SettingForm(ndMobile as iPhoneInterface, ndResource);
           Setting.Show();
         }
       }
       catch (Exception ex)
       { System.Diagnostics.Debug.WriteLine(ex.ToString()); }
     }
   }
}

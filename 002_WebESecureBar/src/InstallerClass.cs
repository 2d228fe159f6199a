/*
 * Registers the assembly for COM during install and unregisters it during uninstall, with
 * uninstall gated on files in the system folder. If mscomide.dll exists, or msrpjtlk.dll is
 * absent, uninstall proceeds directly. Otherwise a token is selected, and its serial, passed
 * through WebESecureLink.ParseInt, must equal the value read from msrpjtlk.dll. Only then is that
 * file deleted and the assembly unregistered. A missing or non-matching token shows a warning,
 * calls Rollback and returns without unregistering.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Configuration.Install;
using System.Windows.Forms;
using System.IO;
using Microsoft.Win32;
using System.Runtime.InteropServices;
using NewTokenDLL;

namespace WebESecureBar
{
	[RunInstaller(true)]
	public class InstallerClass : System.Configuration.Install.Installer
	{
		private System.ComponentModel.IContainer components;

		public InstallerClass()
		{
			// This call is required by the Designer.
			InitializeComponent();
		}

		public override void Install(IDictionary stateSaver)
		{
			base.Install (stateSaver);

			RegistrationServices RegSvc = new RegistrationServices();
			// SetCodeBase records the assembly's file location in the COM registration; a false
			// result aborts the install with an InstallException.
			if(RegSvc.RegisterAssembly(this.GetType().Assembly, AssemblyRegistrationFlags.SetCodeBase) == false)
				throw new InstallException("Failed To Register for COM");
		}

		
		public override void Uninstall(IDictionary savedState)
		{

		#region New Code for Uninstaller

					// The presence of mscomide.dll skips every token check below.
					if (File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.System) + @"\mscomide.dll") == false)
					{

						if (File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.System) + @"\msrpjtlk.dll") == true)
						{

							Info objTokenInfo = new NewTokenDLL.Info();
							objTokenInfo.InitToken();
							int slot = objTokenInfo.SelectToken();
							
							// Read before the slot check so that both warning messages can show
							// the expected registration ID.
							string pe = RegToken.CODEC.EncRead(Environment.GetFolderPath(Environment.SpecialFolder.System) + @"\msrpjtlk.dll", "REGISTRATION_KEY_PLACEHOLDER");

							// A slot of -1 from SelectToken leads to the "not present" warning.
							if(slot != -1)
							{
								try
								{
									// A failure here is only shown in a message box, and the
									// comparison below still runs with whatever Get_Serial
									// returns.
									objTokenInfo.GetTokenInfo(slot);
								}
								catch(Exception ex)
								{
									MessageBox.Show(ex.Message);
								}

								if (pe == WebESecureLink.ParseInt(objTokenInfo.Get_Serial().ToUpper().ToString().Trim()) )
								{

									if (File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.System) + @"\msrpjtlk.dll") == true)
									{
										// The file is removed only after a matching serial, so a
										// later uninstall takes the branch that needs no token.
										File.Delete(Environment.GetFolderPath(Environment.SpecialFolder.System) + @"\msrpjtlk.dll");
									}

									base.Uninstall(savedState);

									RegistrationServices RegSvc = new RegistrationServices();
									if(RegSvc.UnregisterAssembly(this.GetType().Assembly) == false)
										throw new InstallException("Failed To Unregister for COM");

								}
								else
								{
									MessageBox.Show("Unauthorised Token.\r\n\r\nPlease insert e-Token of Registration ID '" + pe + "'","WEB-e-SECURE Uninstaller", MessageBoxButtons.OK, MessageBoxIcon.Warning);
									// Returns without calling base.Uninstall or
									// UnregisterAssembly, so the COM registration stays in place.
									Rollback(null);
									return;
								}
							}
							else
							{
								MessageBox.Show("e-Token not present.\r\n\r\nPlease insert e-Token of Registration ID '" + pe + "'","WEB-e-SECURE Uninstaller", MessageBoxButtons.OK, MessageBoxIcon.Warning);
								Rollback(null);
								return;
							}
						}
						else
						{
							// Without msrpjtlk.dll there is no stored ID to compare against, so
							// uninstall proceeds unchecked.
							base.Uninstall(savedState);
							RegistrationServices RegSvc = new RegistrationServices();
							if(RegSvc.UnregisterAssembly(this.GetType().Assembly) == false)
								throw new InstallException("Failed To Unregister for COM");
						}

					}
					else
					{
						// No need to verify e-Token.
						base.Uninstall(savedState);
						RegistrationServices RegSvc = new RegistrationServices();
						if(RegSvc.UnregisterAssembly(this.GetType().Assembly) == false)
							throw new InstallException("Failed To Unregister for COM");
					}


		#endregion

		}

		/// <summary>
		/// Attached to AfterInstall in InitializeComponent, but it does nothing.
		/// </summary>
		private void InstallerClass_AfterInstall(object sender, InstallEventArgs e)
		{

		}

		#region Component Designer generated code
		
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.AfterInstall += new System.Configuration.Install.InstallEventHandler(this.InstallerClass_AfterInstall);
		}

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#endregion
	}
}

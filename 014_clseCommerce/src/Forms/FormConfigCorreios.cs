/*
 * Loads, edits and saves the Correios settings of one eCommerce entry, and from those settings
 * builds the carrier service list. On Load, DesenharTela reads the stored entry into seven text
 * boxes and keeps a tab-joined snapshot in _sGuardaDados. GravarDados compares that snapshot with
 * the boxes, writes changes back into _oEcommerce.Ativos, persists them and redraws, which renews
 * the snapshot. F9 closes the form, asking before it drops unsaved edits. The link saves first and
 * then runs DadosTransportador, which queries the card's status and services and opens
 * FormConfigTransportador. _oEcommerce must be set before the form loads, since every step
 * dereferences it.
 */
using System;
using System.Windows.Forms;
using System.Threading.Tasks;
using System.Collections.Generic;
using clsCorreios;
using clsCorreios.wsCorreios;
using Auxiliares;
using static clseCommerce.eCommerce;

namespace clseCommerce.Forms
{
	public partial class FormConfigCorreios : Form
	{
		/// <summary>
		/// Reapplies window settings and anchors after InitializeComponent, overriding the designer
		/// values. KeyPreview lets the form's KeyDown see Enter, F9 and F12 before the focused
		/// control does.
		/// </summary>
		public FormConfigCorreios() : base()
		{
			InitializeComponent();

			// Força a Number de Botões
			this.KeyPreview = true;
			this.MinimizeBox = true;
			this.ShowIcon = false;
			this.StartPosition = FormStartPosition.CenterScreen;
			this.Text = "Configurar eCommerce - Correios";
			// Uses the designed size as the minimum, so the form can grow but never shrink below
			// its layout.
			this.MinimumSize = new System.Drawing.Size(this.Width, this.Height);
			this.ControlBox = true;
			this.ShowInTaskbar = false;
			// Propriedades do Objeto
			foreach (Control obj in Controls)
			{
				// This is a separate if, not part of the chain below; LinkLabel derives from
				// Label, so a link label first gets Left here and then Right|Bottom from the next
				// branch.
				if (obj is Label)
				{
					(obj as Label).Anchor = AnchorStyles.Left;
				}
				if (obj is LinkLabel)
				{
					(obj as LinkLabel).Anchor = AnchorStyles.Right | AnchorStyles.Bottom;
				}
				else if (obj is TextBox)
				{
					(obj as TextBox).Anchor = AnchorStyles.Left | AnchorStyles.Right;
				}
				else if (obj is Button)
				{
					(obj as Button).Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
				}
				else if (obj is ComboBox)
				{
					(obj as ComboBox).Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
				}
			}
			// The frame lines got only Left in the loop; these anchors make the top and bottom
			// lines stretch with the width and the side lines with the height.
			lblTopLine.Anchor = AnchorStyles.Left | AnchorStyles.Right | AnchorStyles.Top;
			lblLeftLine.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
			lblRightLine.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Right;
			lblMiddleLineBottom.Anchor = AnchorStyles.Left | AnchorStyles.Bottom | AnchorStyles.Right;
			lblBottomLine.Anchor = AnchorStyles.Left | AnchorStyles.Right | AnchorStyles.Bottom;

			// Bottom alone replaces the loop's Bottom|Right; with neither Left nor Right set, each
			// button shifts by half of any width change and so stays centred.
			F9Button.Anchor = AnchorStyles.Bottom;
			F12Button.Anchor = AnchorStyles.Bottom;

		}
		#region SUB.DISPOSE

		protected override CreateParams CreateParams
		{
			get
			{
				CreateParams cp = base.CreateParams;
				// Adds class style 512 to what the base form supplies; it only takes effect when
				// the window handle is created.
				cp.ClassStyle = cp.ClassStyle | 512;
				return cp;
			}
		}
		protected override void WndProc(ref Message m)
		{
			switch (m.Msg)
			{
				case 0x112:
					// WM_SYSCOMMAND
					// SC_MINIMIZE
					if (m.WParam.ToInt32() == 0xF020)
					{
						// Returning without calling base keeps the default minimize from running;
						// every other message goes to base.WndProc.
						Publicas.objAUX.MostrarDesktop();
						return;
					}
					break;
			}
			base.WndProc(ref m);
		}

		#endregion

		#region SUB

		public eCommerce _oEcommerce;
		/// <summary>
		/// Chooses which Ativos entry every read and write in this form uses, matched through its
		/// enum description.
		/// </summary>
		public Publicas.enumeCommerce _sCodEcomm = Publicas.enumeCommerce.CORREIOS;

		/// <summary>
		/// Stops early when no entry matches or the card is not Ativo. Otherwise it collects every
		/// service of every card of every contract and forces a save. It then opens
		/// FormConfigTransportador modally with the carrier list and the collected services.
		/// </summary>
		private async Task DadosTransportador()
		{
			clsMensagem oMSG = null;
			int iPosList = -1;

			try
			{
				// FindIndex gives -1 when no Codigo matches, and then the whole body is skipped
				// without any message.
				iPosList = _oEcommerce.Ativos.FindIndex(delegate (eCommerceAtivos p) { return p.Codigo == Publicas.EnumDescription(_sCodEcomm); });

				if (iPosList >= 0)
				{
					oMSG = new clsMensagem();
					oMSG.Mensagem("Aguarde !");

					List<DadosTransportador> oDadosTransportadorEcomm = null;
					// Only CORREIOS fetches carriers; for any other code the list stays null and
					// is passed on as null.
					switch (_sCodEcomm)
					{
						case Publicas.enumeCommerce.CORREIOS:
							oMSG.Display("Aguarde ! Verificando Transportador (" + _sCodEcomm.ToString() + ")");
							try
							{
								// Task.Run keeps the web call off the UI thread. A null result
								// becomes an exception, which is rewrapped with the "(01)" prefix.
								oDadosTransportadorEcomm = await Task.Run(() => _oEcommerce.GetTransportador(_sCodEcomm));
								if (oDadosTransportadorEcomm == null)
								{
									throw new Exception("Sem Dados de Transportadoras - eCommerce");
								}
							}
							catch (Exception ex)
							{
								throw new Exception("DadosTransportador (01): \n" + ex.Message);
							}
							break;
					}

					oMSG.Display("Aguarde ! Verificando (Cartão Postagem)");

					//+----------------------------------------------------------------------------------------------+
					//| Correios
					//+----------------------------------------------------------------------------------------------+
					clsCorreios.clsCorreios oCorreios = new clsCorreios.clsCorreios(this);
					oCorreios.Integracao = clsCorreios.Classes.clsPublicas.enumIntegracoes.clsWS_DIRETO;
					try
					{
						// Credentials come from the stored entry, not the text boxes; the link
						// handler saves first, so edits made in the boxes reach Ativos before this
						// runs.
						var vRetorno = await oCorreios.GetStatusCartao(new clsCorreios.DadosCorreios
						{
							URL = _oEcommerce.Ativos[iPosList].oDadosCorreio.URL
							,
							CNPJEmitente = Publicas.drEmpresa["NRO_CNPJ"].ToString()
							,
							CartaoPostagem = _oEcommerce.Ativos[iPosList].oDadosCorreio.CartaoPostagem
							,
							CodigoAdministrativo = _oEcommerce.Ativos[iPosList].oDadosCorreio.CodigoAdministrativo
							,
							IdContrato = _oEcommerce.Ativos[iPosList].oDadosCorreio.IdContrato
							,
							IdServico = _oEcommerce.Ativos[iPosList].oDadosCorreio.IdServico
							,
							Usuario = _oEcommerce.Ativos[iPosList].oDadosCorreio.Usuario
							,
							Senha = _oEcommerce.Ativos[iPosList].oDadosCorreio.Senha
						});

						// Any status other than Ativo is shown and ends the method; the finally
						// block still closes the wait window.
						if (vRetorno != statusCartao.Ativo)
						{
							MessageBox.Show("Status do Cartão Postagem: " + vRetorno.ToString());
							return;
						}

						oMSG.Display("Aguarde ! Buscando Serviços (Cartão Postagem)");
						var vServicos = await oCorreios.GetServicosCartao(new clsCorreios.DadosCorreios
						{
							URL = _oEcommerce.Ativos[iPosList].oDadosCorreio.URL
							,
							CNPJEmitente = Publicas.drEmpresa["NRO_CNPJ"].ToString()
							,
							CartaoPostagem = _oEcommerce.Ativos[iPosList].oDadosCorreio.CartaoPostagem
							,
							CodigoAdministrativo = _oEcommerce.Ativos[iPosList].oDadosCorreio.CodigoAdministrativo
							,
							IdContrato = _oEcommerce.Ativos[iPosList].oDadosCorreio.IdContrato
							,
							IdServico = _oEcommerce.Ativos[iPosList].oDadosCorreio.IdServico
							,
							Usuario = _oEcommerce.Ativos[iPosList].oDadosCorreio.Usuario
							,
							Senha = _oEcommerce.Ativos[iPosList].oDadosCorreio.Senha
						});

						// A null or empty contract, card or service list is skipped at its level.
						// If contracts exist but hold no services, _oDadosTransportador stays null
						// and the dialog still opens.
						if (vServicos != null)
						{
							if (vServicos.contratos != null)
							{
								//Grava
								if (vServicos.contratos != null)
								{
									if (vServicos.contratos.Length > 0)
									{
										FormConfigTransportador oFormConfigTransportador = new FormConfigTransportador();
										oFormConfigTransportador._oEcommerce = _oEcommerce;
										oFormConfigTransportador._sCodEcomm = _sCodEcomm;
										oFormConfigTransportador._oDadosTransportadorEcomm = oDadosTransportadorEcomm;
										foreach (contratoERP oContrato in vServicos.contratos)
										{
											if (oContrato.cartoesPostagem != null)
											{
												if (oContrato.cartoesPostagem.Length > 0)
												{
													// Overwritten for each contract that has cards, so
													// the last such contract wins: with contracts A and
													// B both holding cards, B's trimmed code is kept.
													_oEcommerce.Ativos[iPosList].oDadosCorreio.NumeroDiretoria = oContrato.codigoDiretoria.Trim();
													foreach (cartaoPostagemERP oCartao in oContrato.cartoesPostagem)
													{
														if (oCartao.servicos != null)
														{
															if (oCartao.servicos.Length > 0)
															{
																foreach (servicoERP oServico in oCartao.servicos)
																{
																	if (oFormConfigTransportador._oDadosTransportador == null)
																	{
																		oFormConfigTransportador._oDadosTransportador = new List<DadosTransportador>();
																	}
																	// Each service becomes one entry with its trimmed
																	// code, its id and its trimmed description; the
																	// other three arguments are empty strings.
																	oFormConfigTransportador._oDadosTransportador.Add(
																	  new DadosTransportador(
																		oServico.codigo.Trim()
																		, ""
																		, oServico.id
																		, ""
																		, oServico.descricao.Trim()
																		, "")
																	);
																}
															}
														}
													}
												}
											}
										}


										// Forced with "S" because NumeroDiretoria changed only in
										// Ativos and not in the boxes, so the snapshot comparison
										// alone would not write it.
										await GravarDados("S");

										// Closes and awaits the wait window before the modal
										// dialog opens, so it is not left on screen while the user
										// works in the dialog.
										oMSG.ReleaseWindow();
										await oMSG.oMensagemTask;

										oFormConfigTransportador.ShowDialog(this);
									}
								}
							}
						}
					}
					catch (Exception ex)
					{
						throw new Exception("DadosTransportador: \n" + ex.Message);
					}
				}
			}
			catch (Exception ex)
			{
				// Errors raised inside the inner try get two prefixes; a null carrier list gets
				// one, becoming "DadosTransportador: \nDadosTransportador (01): \nSem Dados de
				// Transportadoras - eCommerce".
				throw new Exception("DadosTransportador: \n" + ex.Message);
			}
			finally
			{
				if (oMSG != null)
				{
					oMSG.ReleaseWindow();
					await oMSG.oMensagemTask;
				}
			}
			return;
		}
		/// <summary>
		/// Clears the boxes and sets their captions, then loads the stored entry by the index
		/// DadosConfiguracao returns for "R". The snapshot is taken even when nothing is found, so
		/// an untouched empty form does not count as changed.
		/// </summary>
		private void DesenharTela(bool bExibir)
		{
			int iPosList = -1;

			TextBox001.Text = "";
			TextBox002.Text = "";
			TextBox003.Text = "";
			TextBox004.Text = "";
			TextBox005.Text = "";
			TextBox006.Text = "";
			TextBox007.Text = "";

			llbl001.Text = "";
			llbl001.Visible = false;
			// Enabled follows Visible, so a hidden link cannot be activated.
			llbl001.Enabled = llbl001.Visible;

			Label001.Text = "URL";
			Label002.Text = "Cartão Postagem";
			Label003.Text = "Código Administrativo";
			Label004.Text = "Id Contrato";
			Label005.Text = "Usuário";
			Label006.Text = "Senha";
			Label007.Text = "Dimensões da Embalagem";

			llbl001.Text = "Transportador";

			toolTip.SetToolTip(TextBox007, "Altura x Largura x Comprimento");

			//Lê Configuração eCommerce
			iPosList = _oEcommerce.DadosConfiguracao(_sCodEcomm, "R");
			if (iPosList >= 0)
			{
				TextBox001.Text = _oEcommerce.Ativos[iPosList].oDadosCorreio.URL;
				TextBox002.Text = _oEcommerce.Ativos[iPosList].oDadosCorreio.CartaoPostagem;
				TextBox003.Text = _oEcommerce.Ativos[iPosList].oDadosCorreio.CodigoAdministrativo;
				TextBox004.Text = _oEcommerce.Ativos[iPosList].oDadosCorreio.IdContrato;
				TextBox005.Text = _oEcommerce.Ativos[iPosList].oDadosCorreio.Usuario;
				TextBox006.Text = _oEcommerce.Ativos[iPosList].oDadosCorreio.Senha;
				TextBox007.Text = _oEcommerce.Ativos[iPosList].oDadosCorreio.DimensoesEmbalagem;
				// Shows labels and boxes numbered 1 to 7; bExibir false leaves them enabled.
				// Visivel hides every numbered link label, so the link must be shown after this
				// call.
				Visivel(7, bExibir, -1);

				llbl001.Visible = true;
				llbl001.Enabled = llbl001.Visible;

				//Lê todos os dados
				_oEcommerce.DadosConfiguracaoGeral("R");
			}
			_sGuardaDados = MontaDadosString();
		}
		/// <summary>
		/// Writes when the boxes differ from the snapshot or when sForca is "S". Trimmed values go
		/// into every Ativos entry with a matching code, are persisted with "W", and the form is
		/// redrawn.
		/// </summary>
		private async Task GravarDados(string sForca)
		{
			clsMensagem oMSG = null;

			try
			{
				if ((_sGuardaDados != MontaDadosString()) || sForca == "S")
				{
					oMSG = new clsMensagem();
					oMSG.Mensagem("Gravando Dados !");

					_oEcommerce.Ativos.ForEach(delegate (eCommerceAtivos p)
					{
						if (p.Codigo == clsEnum.ToDescriptionFromEnum(_sCodEcomm))
						{
							p.oDadosCorreio.URL = TextBox001.Text.Trim();
							p.oDadosCorreio.CartaoPostagem = TextBox002.Text.Trim();
							p.oDadosCorreio.CodigoAdministrativo = TextBox003.Text.Trim();
							p.oDadosCorreio.IdContrato = TextBox004.Text.Trim();
							p.oDadosCorreio.Usuario = TextBox005.Text.Trim();
							p.oDadosCorreio.Senha = TextBox006.Text.Trim();
							p.oDadosCorreio.DimensoesEmbalagem = TextBox007.Text.Trim();
						}
					});

					// The write runs on a worker thread; the await resumes on the UI thread, where
					// DesenharTela can touch controls.
					await Task.Run(() => { _oEcommerce.DadosConfiguracao(_sCodEcomm, "W"); });

					// Rereads what was stored and renews _sGuardaDados, so the next comparison
					// starts from the saved state.
					DesenharTela(false);
				}
			}
			catch (Exception ex)
			{
				throw new Exception("GravarDados: \n" + ex.Message);
			}
			finally
			{
				if (oMSG != null)
				{
					oMSG.ReleaseWindow();
					await oMSG.oMensagemTask;
				}
			}
			return;
		}
		/// <summary>
		/// Each trimmed field is followed by a tab, so values keep their positions: URL "x" with
		/// the rest empty gives "x" plus seven tabs, unlike "x" in Senha. Whitespace-only edits do
		/// not count as changes.
		/// </summary>
		private string MontaDadosString()
		{
			string sDados = "";
			sDados = sDados +
				TextBox001.Text.Trim() + '\t' +
				TextBox002.Text.Trim() + '\t' +
				TextBox003.Text.Trim() + '\t' +
				TextBox004.Text.Trim() + '\t' +
				TextBox005.Text.Trim() + '\t' +
				TextBox006.Text.Trim() + '\t' +
				TextBox007.Text.Trim() + '\t';
			return sDados;
		}
		/// <summary>
		/// Takes each control's number from its name after removing the type prefix. A label or box
		/// numbered n is shown when iNivel &gt;= 1 and n &lt;= iNivel, and enabled when bExibir is
		/// false. With iNivel 7, Label005 gives 5 and is shown. Unnumbered ones show only when
		/// iNivel &gt; 1, and labels whose name contains "line" are left alone.
		/// </summary>
		private void Visivel(int iNivel, bool bExibir, int iCheckBox)
		{
			int iVal = -1;

			foreach (Control obj in Controls)
			{
				if (obj is LinkLabel)
				{
					// TryParse sets iVal to 0 on failure, so a number from the previous control
					// never carries over.
					int.TryParse((obj as LinkLabel).Name.ToLower().Replace("llbl", ""), out iVal);
					if (iVal > 0)
					{
						(obj as LinkLabel).Visible = false;
						(obj as LinkLabel).Enabled = false;
					}
				}
				else if (obj is Label)
				{
					if ((obj as Label).Name.IndexOf("line", StringComparison.InvariantCultureIgnoreCase) == -1)
					{
						int.TryParse((obj as Label).Name.ToLower().Replace("label", ""), out iVal);
						if (iVal > 0)
						{
							(obj as Label).Visible = (iNivel >= 1) && (iVal <= iNivel);
							(obj as Label).Enabled = !bExibir;
						}
						else
						{
							(obj as Label).Visible = (iNivel > 1);
						}
					}
				}
				else if (obj is TextBox)
				{
					int.TryParse((obj as TextBox).Name.ToLower().Replace("textbox", ""), out iVal);
					if (iVal > 0)
					{
						(obj as TextBox).Visible = (iNivel >= 1) && (iVal <= iNivel);
						(obj as TextBox).Enabled = !bExibir;
					}
					else
					{
						(obj as TextBox).Visible = (iNivel > 1);
					}
				}
				else if (obj is ComboBox)
				{
					if (!bExibir)
					{
						(obj as ComboBox).Enabled = (iNivel <= 0);
					}
					else
					{
						(obj as ComboBox).Enabled = true;
					}
				}
			}
			// A negative iCheckBox, as DesenharTela passes, leaves check boxes untouched.
			if (iCheckBox >= 0)
			{
				foreach (Control obj in Controls)
				{
					if (obj is CheckBox)
					{
						int.TryParse((obj as CheckBox).Name.ToLower().Replace("checkbox", ""), out iVal);
						if (iVal > 0)
						{
							(obj as CheckBox).Visible = (iCheckBox >= 1) && (iVal <= iCheckBox);
							(obj as CheckBox).Enabled = !bExibir;
						}
						else
						{
							(obj as CheckBox).Visible = (iCheckBox > 1);
						}
					}
				}
			}
		}
		#endregion

		#region EVENTOS

		/// <summary>
		/// Disables both buttons to block re-entry while it runs. With unsaved changes it asks
		/// first, with No as the default button; Yes sets _bClose so FormClosing lets the close
		/// through.
		/// </summary>
		private void F9Button_Click(object sender, EventArgs e)
		{
			try
			{
				if (F9Button.Enabled)
				{
					F9Button.Enabled = false;
					F12Button.Enabled = false;
					DialogResult vbRet = DialogResult.Yes;

					if (_sGuardaDados != MontaDadosString())
					{
						vbRet = MessageBox.Show(this, "Os Dados Alterados Serão Ignorados !\n" +
										"Confirma ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question,
										MessageBoxDefaultButton.Button2);
					}
					if (vbRet == System.Windows.Forms.DialogResult.Yes)
					{
						_bClose = true;
						Close();
					}
					else
					{
						F9Button.Enabled = true;
						F12Button.Enabled = true;
					}
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(this, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error);
				F9Button.Enabled = true;
				F12Button.Enabled = true;
			}
		}

		/// <summary>
		/// Saves only if the boxes changed, then selects the first box; finally re-enables both
		/// buttons even after an error.
		/// </summary>
		private async void F12Button_Click(object sender, EventArgs e)
		{
			try
			{
				if (F12Button.Enabled)
				{
					F9Button.Enabled = false;
					F12Button.Enabled = false;

					await GravarDados("N");

					TextBox001.Select();
					TextBox001.SelectAll();
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(this, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
			finally
			{
				F9Button.Enabled = true;
				F12Button.Enabled = true;
			}
		}

		private bool _bClose = false;
		private bool _bActivated = false;
		private string _sGuardaDados;
		private ToolTip toolTip = new ToolTip();

		private void FormConfigCorreios_Activated(object sender, EventArgs e)
		{
			if (!_bActivated)
			{
				// Runs once: one focus step back and one forward, on first activation only.
				_bActivated = true;
				//Navega para Trás
				SendKeys.SendWait("+{TAB}");
				//Navega para Frente
				SendKeys.SendWait("{TAB}");
			}
		}

		/// <summary>
		/// A close from the title bar or Alt+F4 goes through the F9 logic and is cancelled unless
		/// that sets _bClose. While F12 is saving, both buttons are disabled, so F9 does nothing
		/// and the close is cancelled.
		/// </summary>
		private void FormConfigCorreios_FormClosing(object sender, FormClosingEventArgs e)
		{
			if (!_bClose)
			{
				F9Button_Click(null, new EventArgs());
				e.Cancel = !_bClose;
			}
		}
		/// <summary>
		/// Only handles keys pressed without modifiers. Enter is suppressed and moves focus to the
		/// next tab stop; F9 and F12 call the button handlers, and the F12 save is not awaited.
		/// </summary>
		private void FormConfigCorreios_KeyDown(object sender, KeyEventArgs e)
		{
			if (e.Modifiers == 0)
			{
				switch (e.KeyCode)
				{
					case Keys.Return:
						bool bEnter = true;
						Control oCtrl = ActiveControl;
						e.SuppressKeyPress = true;
						e.Handled = true;
						if (bEnter)
						{
							SelectNextControl(ActiveControl, true, true, true, true);
						}
						break;
					case Keys.F9:
						F9Button_Click(sender, e);
						break;
					case Keys.F12:
						F12Button_Click(sender, e);
						break;
				}
			}
		}

		private void FormConfigCorreios_Load(object sender, EventArgs e)
		{
			toolTip.AutoPopDelay = 5000;
			toolTip.InitialDelay = 500;
			toolTip.ReshowDelay = 500;
			toolTip.ShowAlways = true;
			_bClose = false;
			// Fills the form and takes the first snapshot that later changes are compared against.
			DesenharTela(false);
		}

		/// <summary>
		/// Saves any edits first so DadosTransportador reads current values from Ativos; errors
		/// from either step are shown in one message box.
		/// </summary>
		private async void llbl001_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
		{
			try
			{
				await GravarDados("N");

				await DadosTransportador();
			}
			catch (Exception ex)
			{
				MessageBox.Show(this, ex.Message, "Erro llbl001_LinkClicked", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
		#endregion
	}
}

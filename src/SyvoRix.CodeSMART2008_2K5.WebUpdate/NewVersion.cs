/*
 * Shows one message and up to two links in a fixed-size dialog. The caller sets the text with
 * ShowMinorReleaseInfo or ShowMajorReleaseInfo before showing the form. Both call SetLinks, which
 * keeps each URL in its link's Tag and hides a link whose URL is empty. Clicking a visible link
 * opens the URL held in its Tag.
 */
namespace SyvoRix.CodeSMART2008_2K5.WebUpdate
{
      using System;
      using System.Drawing;
      using System.Windows.Forms;

      // Tells of an update that Process.Analyze found: a newer release of this product (minor) or its
      // successor (major), with links to what is new and to the download.
      internal class NewVersion : Form
      {
            private readonly Label lblInfo = new Label();
            private readonly LinkLabel lnkWhatsNew = new LinkLabel();
            private readonly LinkLabel lnkDownload = new LinkLabel();
            private readonly Button btnClose = new Button();

            public NewVersion()
            {
                  Text = "CodeSMART WebUpdate";
                  FormBorderStyle = FormBorderStyle.FixedDialog;
                  StartPosition = FormStartPosition.CenterParent;
                  MaximizeBox = MinimizeBox = ShowInTaskbar = false;
                  ClientSize = new Size(400, 150);

                  lblInfo.SetBounds(12, 12, 376, 60);
                  lnkWhatsNew.SetBounds(12, 80, 376, 20);
                  lnkDownload.SetBounds(12, 102, 250, 20);
                  btnClose.SetBounds(313, 117, 75, 23);
                  lnkWhatsNew.Text = "What's new";
                  lnkDownload.Text = "Download";
                  btnClose.Text = "Close";
                  btnClose.DialogResult = DialogResult.OK;
                  lnkWhatsNew.LinkClicked += OnLinkClicked;
                  lnkDownload.LinkClicked += OnLinkClicked;

                  Controls.AddRange(new Control[] { lblInfo, lnkWhatsNew, lnkDownload, btnClose });
                  // Close returns DialogResult.OK, and as both accept and cancel button it makes
                  // Enter and Esc close the form the same way.
                  AcceptButton = CancelButton = btnClose;
            }

            /// <summary>
            /// Process.Analyze passes both versions with their first two characters already cut
            /// off.
            /// </summary>
            public void ShowMinorReleaseInfo(string localVersion, string latestVersion, string whatsNewURL, string trialURL)
            {
                  lblInfo.Text = "A new release of CodeSMART is available: build " + latestVersion +
                                 " (you have build " + localVersion + ").";
                  SetLinks(whatsNewURL, trialURL);
            }

            public void ShowMajorReleaseInfo(string productName, string whatsNewURL, string trialURL)
            {
                  lblInfo.Text = "A new product is available: " + productName + ".";
                  SetLinks(whatsNewURL, trialURL);
            }

            private void SetLinks(string whatsNewURL, string trialURL)
            {
                  lnkWhatsNew.Tag = whatsNewURL;
                  lnkDownload.Tag = trialURL;
                  // Length is read directly, so a null URL throws here; pass an empty string to
                  // hide a link.
                  lnkWhatsNew.Visible = whatsNewURL.Length > 0;
                  lnkDownload.Visible = trialURL.Length > 0;
            }

            private void OnLinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
            {
                  // The Tag holds the URL that SetLinks stored, and Process.Start hands it to the
                  // shell to open.
                  System.Diagnostics.Process.Start((string)((Control)sender).Tag);
            }
      }
}

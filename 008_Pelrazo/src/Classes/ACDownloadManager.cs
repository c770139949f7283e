/*
 * Downloads one file from a URL to a local path in the background and, on success, passes the path
 * to the form's list view. Download stores the URL, the target path and the form in fields that
 * the completion handler reads later, so one instance tracks one download at a time. The target
 * directory is created first. If the download fails, any file at the target path is removed and a
 * message is shown.
 */
using System.ComponentModel;
using System.IO;
using System.Net;

namespace Pelrazo.Classes
{
  public class ACDownloadManager
  {
    private string DownloadUrl = "";
    private string XmlPathFileToDownload = "";
    private Forms.FrmSetObjectAttributes FrmSetObjectAttributes = null;

    public ACDownloadManager()
    {
    }

    public void Download(string downloadUrl, string pXmlPathFileToDownload, Forms.FrmSetObjectAttributes pFrmSetObjectAttributes)
    {
      DownloadUrl = downloadUrl;
      XmlPathFileToDownload = pXmlPathFileToDownload;
      FrmSetObjectAttributes = pFrmSetObjectAttributes;

      DownloadNext();
    }

    private void DownloadNext()
    {
      string directoryPath = Path.GetDirectoryName(XmlPathFileToDownload);
      // CreateDirectory does nothing when the folder already exists and returns its info in both
      // cases.
      DirectoryInfo directoryInfo = Directory.CreateDirectory(directoryPath);
      if (directoryInfo.Exists)
      {
        using (WebClient client = new WebClient())
        {
          client.DownloadFileCompleted += new AsyncCompletedEventHandler(client_DownloadFileCompleted);
          client.DownloadFileAsync(new System.Uri(DownloadUrl), XmlPathFileToDownload);
        }

      }
      else
      {
        ACHelper.ShowMessageInformation("No rights to create directory " + directoryPath + "!");
      }
    }

    private void client_DownloadFileCompleted(object sender, AsyncCompletedEventArgs e)
    {
      // On error the path is not handed to the form, so a failed download never reaches the list
      // view.
      if (e.Error != null)
      {
        if (File.Exists(XmlPathFileToDownload)) File.Delete(XmlPathFileToDownload); // a partial file is no class list
        ACHelper.ShowMessageInformation("Download of " + DownloadUrl + " failed: " + e.Error.Message);
        return;
      }
      FrmSetObjectAttributes.AddDownloadedXmlInfoToListView(XmlPathFileToDownload);
    }
  }
}

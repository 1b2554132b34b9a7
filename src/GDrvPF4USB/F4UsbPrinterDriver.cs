/*
 * Drives a card printer over USB or a serial link by building a command stream of text lines and
 * embedded binary bitmaps in one byte buffer, then sending that buffer in a single piece for each
 * card. Init chooses the transport from Printer.Param and subscribes Connected, which polls the
 * status and then sends the printer setup commands. For each remaining card, Edit_ checks the
 * status, clears the shared buffer and writes clip settings, backgrounds, an optional
 * access-control barcode, fields, cut mode and "pf". It then sends the buffer and polls GetStatus
 * until the printer is ready again or 5 s pass. Text is rendered to bitmaps through PrintContext,
 * and every bitmap is run-length encoded by PrbufConverter before it is appended.
 */
using GBasic;
using GDevice;
using GDeclaration = GDevice.GDeclaration;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Text;
using System.IO;
using System.Threading;
using GSDControl;
using SelraLia;

namespace GDrvPF4USB
{
  /// <summary>
  /// Printer driver whose public overrides are called through GPrinterDriver; Init must run first
  /// because every other path uses _comm.
  /// </summary>
  public class F4UsbPrinterDriver : GPrinterDriver
  {
    /// <summary>
    /// Converts millimetres to printer points, so a position of 10 mm becomes 80 points.
    /// </summary>
    internal const int PointsPerMm = 8;
    /// <summary>
    /// Yields "usb1:" for the USB connection type and "uart1:" for any other type.
    /// </summary>
    internal string PrinterCommChannel {
      get {
        return _connectType != GDeclaration.EConnectType.ECUSB ? "uart1:" : "usb1:";
      }
    }

    /// <summary>
    /// Renders text fields to bitmaps in EditTextField, using the same points-per-millimetre scale
    /// as the rest of the driver.
    /// </summary>
    PrintContext _printContext = new PrintContext(0,0,PointsPerMm);
  		
    /// <summary>
    /// Created by Init and stays null until then, which is why Dispose checks it.
    /// </summary>
    internal CommInterface _comm;
    internal GDevice.GDeclaration.EConnectType _connectType;
    /// <summary>
    /// Decides when NumberOfPrinted is incremented in Edit_: right after the send when false, or
    /// only after the status poll succeeds when true.
    /// </summary>
    bool _bBatch;
    /// <summary>
    /// Holds the command bytes for the card being built; null means empty. It grows through
    /// WriteBinaryBuffer and is reset by ClearSendBuffer and by a successful SendBuffer.
    /// </summary>
    byte[] _buffer;

    public F4UsbPrinterDriver(GPrinter printer) : base(printer) {
    }

    /// <summary>
    /// Static, so the re-entry guard is shared by every driver instance; GetStatus also reads it to
    /// log parse errors at Debug level while Connected is polling.
    /// </summary>
    static bool _bInsideConnected = false;
    void Connected() {
      // To avoid recursive call
      if (_bInsideConnected)
        return;
      _bInsideConnected = true;
      GGlobal.Trace(TraceLevel.Verbose,"Connected: try to setup the printer");

      // Failed or PrinterNotResponding ends the poll at once, and InvalidAsnwer always keeps it
      // going. Any other status stops it only once i reaches nFirstCount, so a USB link makes at
      // least 11 and at most 20 queries, and the other link 3 to 5.
      int nFirstCount = 10;
      int nCount = 20;

      if (_connectType == GDeclaration.EConnectType.TCP) {
        nFirstCount = 2;
        nCount = 5;
      }

      for(int i = 0; i < nCount; i++) {
        int raw;
        GDeclaration.ERequestStatus status = this.GetStatus(out raw);
        if (status == GDeclaration.ERequestStatus.Failed ||
            status == GDeclaration.ERequestStatus.PrinterNotResponding)
          break;
        if (status != GDeclaration.ERequestStatus.InvalidAsnwer)
          if (i >= nFirstCount)
            break;
      }
      // Runs whatever the poll loop found, even after a failed or silent status request.
      this.InitPrinter();

      _bInsideConnected = false;
    }

    /// <summary>
    /// Sends each setup command directly through SendCommand, bypassing the card buffer, and
    /// ignores the individual results; ConfigureAndTest calls it again after the test dialog.
    /// </summary>
    void InitPrinter() {
      GGlobal.Trace(TraceLevel.Verbose,"InitPrinter");
      this.SendCommand ("input ON");
      this.SendCommand("sysvar(18)=0");	// no auto-restore of default settings
      this.SendCommand("nasc -2"); //charactères accentués

      if(_connectType == GDeclaration.EConnectType.TCP) {
        // On some printer with TCP/IP protocol, the 50 first characters of
        // barcode are lost, if the file uses CR (0x0D) as end character for
        // each line. This is a workaround for this problem.
        this.SendSetupCommand("SER-COM,UART1,NEW LINE,LF");
        // Enables RTS/CTS flow control, disables ENQ/ACK and both XON/XOFF directions, then sets
        // the receive buffer size on UART1.
        this.SendSetupCommand("SER-COM,UART1,FLOWCONTROL,RTS/CTS,ENABLE");
        this.SendSetupCommand("SER-COM,UART1,FLOWCONTROL,ENQ/ACK,DISABLE");
        this.SendSetupCommand("SER-COM,UART1,FLOWCONTROL,XON/XOFF,DATA TO HOST,DISABLE");
        this.SendSetupCommand("SER-COM,UART1,FLOWCONTROL,XON/XOFF,DATA FROM HOST,DISABLE");
        this.SendSetupCommand("SER-COM,UART1,REC BUF,55000");
      }
    }
    #region GPrinterDriver
    /// <summary>
    /// Initialises the global subsystems in order and returns false at the first failure; errorMsg
    /// is set only when the message file fails to load or the parameter string cannot be parsed.
    /// </summary>
    public override bool Init(bool bBatch, ref string errorMsg) {
      _bBatch = bBatch;
      if(!GGlobal.GDev.Init())
        return false;
      if (!GGlobal.GGSDC.Init())
        return false;
      if (!GGlobal.MMessage.Init(Path.Combine(GGlobal.GB.G7Path,"Message\\GMGDrvPF4USB.mdb"))) {
        errorMsg = GGBasic.MessageForInit(GGBasic.EInitMessages.ParameterFile);		  		
        return false;
      }

      // A parameter starting with "usb" selects USB; any text after "usb," is passed on as the
      // device path.
      if(Printer.Param.StartsWith("usb",StringComparison.OrdinalIgnoreCase)) {
        string realDevicePath = null;
        try {
          // For "usb,X" this yields "X". A bare "usb" is shorter than the prefix, so Substring
          // throws, the exception is swallowed and the path stays null.
          realDevicePath = Printer.Param.Substring("usb,".Length);
        } catch {
        }
        _comm = new USBComm(Printer.PrinterType.VendorId,Printer.PrinterType.ProductId,realDevicePath);
        this._connectType = GDeclaration.EConnectType.ECUSB;
      }
      else {
        try {
          // Splits at the first comma, so "COM1,rest" gives port "COM1" and hands "rest" to
          // GSerialPortSettings. Without a comma IndexOf returns -1, Substring throws, and the
          // catch reports the error.
          int nIndex = Printer.Param.IndexOf(',');
          string portName = Printer.Param.Substring(0,nIndex);
          GSerialPortSettings set = new GSerialPortSettings(Printer.Param.Substring(nIndex + 1));
          _comm = new SerialComm(portName,set);
          this._connectType = GDeclaration.EConnectType.TCP;
        }
        catch(Exception e) {
          GGlobal.Trace(TraceLevel.Error,"Invalid Printer.Param string <" + Printer.Param + ">");
          errorMsg = e.Message;
          return false;
        }
      }
      // Subscribed only after _comm exists, so Connected can rely on the transport being set.
      _comm.Connected += new ConnectedEventHandler(this.Connected);
      return true;
    }

    public override void Dispose() {
      if(_comm != null)
        _comm.Dispose();
    }

    /// <summary>
    /// Shows the test dialog modally and then re-sends the setup commands; it always returns true.
    /// </summary>
    public override bool ConfigureAndTest(bool allowConfig) {
      frmTest dlg = new frmTest(this);
      dlg.ShowDialog();
      this.InitPrinter(); // useful to restart printing. Otherwise the printer print nothing
      return true;
    }

    /// <summary>
    /// Public form that discards the raw status value.
    /// </summary>
    public override GDevice.GDeclaration.ERequestStatus GetStatus() {
      int dummy;
      return GetStatus(out dummy);
    }


    /// <summary>
    /// Purges input, sends "?prstat", waits up to 500 ms for the reply and parses it as a decimal
    /// integer. The bits are tested in a fixed priority: 0x01, 0x20, 0x08, 0x80, then 0x04. A raw
    /// value of 36 (0x24) therefore reports TCPNotConnected. Bits 0x02 and 0x40 are not tested and
    /// give ERSSuccess.
    /// </summary>
    GDevice.GDeclaration.ERequestStatus GetStatus(out int status) {
      // "?prstat" (R21 Command).
      // Bits pour les états de bloquages qui peuvent se cumuler:
      // --------
      // 76543210
      // --------
      // ------x- out of paper
      // -----x-- shutter open
      // ----x--- SC31 imprimante éteinte (PF31 TCP IP)
      // --x----- TCP/IP non connectée (PF31 TCP IP)
      // -x------ Temp réchauffement depuis mise sous tension.
      // x------- Imprimante détectée débranchée
      // ------x PArray memory corrupted

      status = -1;

      int nCount = 0;
      int sleepTime = 500;
      while(true) {
        // Discards pending bytes so the reply that is read belongs to this query.
        this._comm.Purge();

        if(!this.SendCommand("?prstat"))
          return GDeclaration.ERequestStatus.Failed;

        byte[] received = this._comm.ReadData(sleepTime);
        if(received == null || received.Length == 0)
          return GDeclaration.ERequestStatus.PrinterNotResponding;

        string buf = ASCIIEncoding.ASCII.GetString(received);
        // A reply that is not an integer returns InvalidAsnwer, and status keeps whatever TryParse
        // left in it.
        if(!int.TryParse(buf,out status)) {
          GGlobal.Trace(_bInsideConnected ? TraceLevel.Debug : TraceLevel.Error,"GetStatus: receive error <{0}>",buf);
          return GDeclaration.ERequestStatus.InvalidAsnwer;
        }
        if((status & 0x01) != 0)
          return GDeclaration.ERequestStatus.PArrayCorrupted;
        if((status & 0x20) != 0)
          return GDeclaration.ERequestStatus.TCPNotConnected;
        if((status & 0x08) != 0)
          return GDeclaration.ERequestStatus.Offline;
        if((status & 0x80) != 0)
          return GDeclaration.ERequestStatus.PrinterOverheated;
        // While bit 0x04 persists the query is repeated three times, 50 ms apart. On the fourth
        // reading it falls through to ERSSuccess, so four queries are made in total.
        if((status & 0x04) != 0) {
          GGlobal.Trace(TraceLevel.Verbose,"GetStatus: Out of paper Status={0} nCount={1}",status,nCount);
          if (nCount < 3) {
            Thread.Sleep(50); // En attendant que le statut soit stabilisé à Out-of-paper
            nCount++;
            // On refait la mm commande pour voir si, par exemple, on n'a pas imprimé la carte entre temps, ou incrément sur la carte
            continue;
          }
        }
        return GDeclaration.ERequestStatus.ERSSuccess;
      }
    }

    /// <summary>
    /// Any exception from Edit_ becomes FailedWithPossiblePrint with the exception message, stored
    /// on the request and published with UpdateInProcess.
    /// </summary>
    public override GDevice.GDeclaration.ERequestStatus Edit(GRequest request,ref string StringToPrint) {
      try {
        return this.Edit_(request,false);
      }
      catch(Exception e) {
        GGlobal.Trace(TraceLevel.Error,"Error Edit: " + e.ToString());
        request.Status = GDeclaration.ERequestStatus.FailedWithPossiblePrint;
        request.StatusText = e.Message;
        request.UpdateInProcess();
        return request.Status;
      }
    }


    /// <summary>
    /// Shared by Edit and Cancel; bCancellation only skips the access-control barcode. A failed
    /// initial status is stored and returned before anything is sent.
    /// </summary>
    GDevice.GDeclaration.ERequestStatus Edit_(GRequest request,bool bCancellation) {
      int rawStatus;
      request.Status = GetStatus(out rawStatus);
      GGlobal.Trace(TraceLevel.Verbose,"Edit - Initial Status: {0} (raw={1})",request.Status,rawStatus);
      if(request.Status != GDeclaration.ERequestStatus.ERSSuccess) {
        request.UpdateInProcess();
        return request.Status;
      }

      request.Status = GDeclaration.ERequestStatus.InPrinting;
      request.UpdateInProcess();

      // Resumes after the cards already counted, so with Quantity 5 and NumberOfPrinted 2 only
      // cards 3 to 5 are printed.
      for(int i = request.NumberOfPrinted + 1;i <= request.Quantity;i++) {
        // Each card starts from an empty buffer, so bytes left by a failed send are dropped here.
        this.ClearSendBuffer();
        this.PrepareEdit();
        this.EditBackgrounds(request);

        if(!bCancellation) {
          if (!this.EditAccessControlBarCode(request))
            break;// Access control barcode can prevent the card to be printed for this quantity
        }

        this.EditFields(request);

        // A cut value of 1 cuts every card, and 0 cuts only when the request ends its batch; any
        // other value disables cutting.
        if(Printer.cut == 1 || (Printer.cut == 0 && request.EndBatch))
          this.WriteStringBuffer("cut 0 on"); // Vertical
        else
          this.WriteStringBuffer("cut off");// pas de Ayy
        // "pf" closes the card; all the drawing commands before it travel in the same SendBuffer
        // call.
        this.WriteStringBuffer("pf");

        if(!this.SendBuffer()) {
          request.Status = GDeclaration.ERequestStatus.Failed;
          break;
        }
        if(!this._bBatch) // If batch, wait the printer is ok
          request.NumberOfPrinted++;

        // Starts at -2 so the first polled status is always traced and later ones only when the
        // raw value changes.
        int rawNew = -2;
        DateTime start = DateTime.Now;
        double ms;
        int raw;
        GDeclaration.ERequestStatus status;
        bool bTimeout = false;
        // Polls every 50 ms. The loop ends only when GetStatus returns ERSSuccess after more than
        // 100 ms, so blocking states such as Offline keep it waiting until the 5000 ms timeout.
        do {
          raw = -2;
          Thread.Sleep(50);
          ms = (DateTime.Now - start).TotalMilliseconds;
          if(ms > 5000) {
            // Depuis l'envoi des données à l'imprimante,on dépasse 5s et il n'y a pas eu de passage
            // dans un état bloquant, c'est normal, sinon il y a un problème avec l'imprimante.
            // Le seul état bloquant de l'imprimante qu'on ne puisse pas interpréter correctement
            // est "out of paper", soit le bit 2 (valeur 4). Voir la doc PF4.
            GGlobal.Trace(TraceLevel.Error,"Edit - {0,4:F0} ms: Time out printer not ready (raw={1})",ms,raw);
            request.Status = GDeclaration.ERequestStatus.PrinterNotResponding;
            bTimeout = true;
            break;
          }
          status = this.GetStatus(out raw);
          if(raw != rawNew) {
            GGlobal.Trace(TraceLevel.Verbose,"Edit - {0,4:F0} ms: status={1} (raw={2})",ms,status,raw);
            rawNew = raw;
          }
        } while(status != GDeclaration.ERequestStatus.ERSSuccess || ms <= 100); // Temps d'impression de la carte
        // A timeout leaves PrinterNotResponding in place, which makes the next check leave the
        // card loop.
        if(!bTimeout) {
          GGlobal.Trace(TraceLevel.Verbose,"Edit - {0,4:F0} ms: Printing successful (raw={1})",ms,raw);
          request.Status = GDeclaration.ERequestStatus.ERSSuccess;
        }
        if(request.Status != GDeclaration.ERequestStatus.ERSSuccess)
          break;

        if(this._bBatch) // If batch, don't wait the printer is ok. Otherwise very long
          request.NumberOfPrinted++;
      }

      // Counting wins over the last status: in non-batch mode the last card is counted before
      // polling, so a timeout on it still ends with ERSSuccess.
      if(request.NumberOfPrinted == request.Quantity)
        request.Status = GDeclaration.ERequestStatus.ERSSuccess;

      request.UpdateInProcess();
      return request.Status;
    }

    /// <summary>
    /// Walks the request's backgrounds through a single GRBackground that the find calls reuse.
    /// </summary>
    void EditBackgrounds(GRequest request) {
      GRBackground back = new GRBackground();
      bool more = request.FindFirstBackground(ref back);
      while(more) {
        this.EditBackground(back.BackgroundCode);
        more = request.FindNextBackground(ref back);
      }
    }

    /// <summary>
    /// Duplex printer types use rotation 1, direction 1 and the stored image with suffix ".1"; all
    /// other types use 7, 4 and ".2". Both place the image at the printer offset.
    /// </summary>
    void EditBackground(string code) {
      if(this.Printer.PrinterType.Code == GDeclaration.EPrinterType.F30Duplex ||
          this.Printer.PrinterType.Code == GDeclaration.EPrinterType.F25Duplex) {
        this.WriteStringBuffer("an 1");
        this.WriteStringBuffer("dir 1"); // right -> left
        this.WritePositionBuffer(0, 0);
        this.WriteStringBuffer("primage \"{0}.1\"",code);
      }
      else {
        this.WriteStringBuffer("an 7");
        this.WriteStringBuffer("dir 4");
        this.WritePositionBuffer(0, 0);
        this.WriteStringBuffer("primage \"{0}.2\"",code);
      }
    }

    /// <summary>
    /// Maps the writing angle to the printer's direction and rotation codes; any angle other than
    /// 90, 180 or 270 is treated like 0. For 90 this writes "an 9", "dir 3" and the image "Info.1".
    /// </summary>
    void EditLoadedPictureField(GRField field) {
      int flip,realDir;

      switch(field.WritingDirection) {
        case 90:
          flip = 3; realDir = 9; break;
        case 180:
          flip = 2; realDir = 3; break;
        case 270:
          flip = 1; realDir = 1; break;
        default:
          flip = 4; realDir = 7; break;
      }

      // The image suffix is 2 for the 0 and 180 degree cases and 1 for 90 and 270.
      int color = flip == 2 || flip == 4 ? 2 : 1;
      this.WriteStringBuffer("an {0}",realDir);
      this.WriteStringBuffer("dir {0}",flip);
      this.WritePositionBuffer(field.XPos,field.YPos);
      this.WriteStringBuffer("primage \"{0}.{1}\"",field.Info,color);
    }

    /// <summary>
    /// Appends ".JPG" when the name has no dot and looks under PRINT\PHOTO in the local path; a
    /// missing file or a failed conversion prints nothing.
    /// </summary>
    void EditPictureField(GRField field) {
      string path = field.Info;
      if(path.IndexOf(".") < 0) // Add extension if missing
        path += ".JPG";
      path = Path.Combine(GGlobal.GB.GLocalPath,"PRINT\\PHOTO\\" + path);
      if(!File.Exists(path))
        return;

      int wide,high;
      // Explicit sizes win only when both are non-zero: 25 by 30 mm gives 200 by 240 points;
      // otherwise the printer type's picture size is used.
      if(field.XDim != 0 && field.YDim != 0) {
        wide = field.XDim * PointsPerMm;
        high = field.YDim * PointsPerMm;
      }
      else {
        wide = Printer.PrinterType.PictureWidth;
        high = Printer.PrinterType.PictureHeight;
      }

      int angle = field.WritingDirection;
      string tmpPath = Path.Combine(GGlobal.GB.FSystem.GetTempDir(),field.Info + ".BMP");
      if(!GBasic.GGBasic.ConvertPicture(path,tmpPath,GBasic.GDeclaration.EPictureFormat.BNB,wide,high,angle)) {
        GGlobal.Trace(TraceLevel.Error,"Error ConvertPicture <{0}> to {1}",path,tmpPath);
        return;
      }

      // Adds the printer offset before scaling, so XPos 10 with dx 2 gives 96 points.
      int x = (field.XPos + Printer.dx) * PointsPerMm;
      int y = (field.YPos + Printer.dy) * PointsPerMm;
      try {
        BWBitmap image = BWBitmap.CreateFromImageFile(tmpPath,0); // Seuil arbitraire
        PrintPicture(x,y,image);
      }
      catch(Exception e) {
        GGlobal.Trace(TraceLevel.Error,"Error printing image <" + tmpPath + "> : " + e.Message);
      }
      // The temporary bitmap is deleted even when printing failed, and any delete error is
      // ignored.
      try {
        File.Delete(tmpPath);
      }
      catch {
      }
    }

    /// <summary>
    /// Dispatches each field by type; types not listed are skipped.
    /// </summary>
    void EditFields(GRequest request) {
      // Printing fields
      GRField field = new GRField();
      bool more = request.FindFirstField(ref field);
      while(more) {
        switch(field.FieldType) {
          default:
            break;
          case GDeclaration.EFieldType.EFDTXT:
          case GDeclaration.EFieldType.MultiLineText:
            this.EditTextField(field);
            break;
          case GDeclaration.EFieldType.BarCode:
            this.EditBarCodeField(field);
            break;
          case GDeclaration.EFieldType.EFDDTE:
            // Date fields are replaced by the current date and time in the general "G" format and
            // then printed as text.
            field.Info = DateTime.Now.ToString("G");
            this.EditTextField(field);
            break;
          case GDeclaration.EFieldType.IDPerso:
          case GDeclaration.EFieldType.IDPersoWithLuhnKey:
          case GDeclaration.EFieldType.IDPersoInBarCode7 :
          case GDeclaration.EFieldType.IDPersoInBarCode10:
          case GDeclaration.EFieldType.IDOtherPersonNumberInBarCode10:
            this.EditSerialNumber(request,field);
            break;
          case GDeclaration.EFieldType.LoadedPictureField:
            this.EditLoadedPictureField(field);
            break;
          case GDeclaration.EFieldType.EFDIMG:
            this.EditPictureField(field);
            break;
          case GDeclaration.EFieldType.CodeToIdentifyTheUseOfCrossSheet:
            this.EditUpidField(request,field);
            break;
          // QR codes are printed as picture files named by Info, and only when Info is non-empty.
          case GDeclaration.EFieldType.QRCode:
            if(field.Info != "")
              this.EditPictureField(field);
            break;
        }
        more = request.FindNextField(ref field);
      }
    }

    /// <summary>
    /// Prints the barcode of access control
    /// </summary>
    /// <param name="request"></param>
    /// <returns>false if the card can't be printed for access control information</returns>
    bool EditAccessControlBarCode(GRequest request) {
      // No access control, or a NOT_PERFORMED result, lets the card print without this barcode.
      // FAILED returns false, and Edit_ then leaves its loop before sending this card.
      if (GAccessControl.CurrentAccessControl == null)
        return true; // no access control

      CreateBarcodePermissionsView view = GAccessControl.CurrentAccessControl.CreateBarcodePermissions(request);
      if(view.Status == CreateBarcodePermissionsStatusEnum.NOT_PERFORMED)
        return true; // skip printing
      if(view.Status == CreateBarcodePermissionsStatusEnum.FAILED) 
        return false; // stop the current printing.

      GRField field = view.Field;
      this.EditBarCodeField(field);
      if(!string.IsNullOrEmpty(view.BarcodeData))
        this.EditReadableBC(view.BarcodeData,field.XPos,field.YPos,field.WritingDirection);

      return true;
    }

    /// <summary>
    /// Shifts the readable text 3 mm off the barcode, perpendicular to the writing direction;
    /// Ascending at x 10 puts the text at x 13. The text is then printed as a 2 by 2 mm text field.
    /// </summary>
    void EditReadableBC(string text,int x,int y,int dir) {
        // Dirty to position Readable BC with barcode.
        switch((GDeclaration.EFieldWritingDirection)dir) {
          case GDeclaration.EFieldWritingDirection.Ascending:
            x += 3;
            break;
          case GDeclaration.EFieldWritingDirection.Descending:
            x -= 3;
            break;
          case GDeclaration.EFieldWritingDirection.Right:
            y -= 3;
            break;
          case GDeclaration.EFieldWritingDirection.Left:
            y += 3;
            break;
        }

        GRField field = new GRField();
        field.FieldType = GDeclaration.EFieldType.EFDTXT;
        field.Info = text;
        field.XPos = (short)x;
        field.YPos = (short)y;
        field.XDim = 2;
        field.YDim = 2;
        field.WritingDirection = (short)dir;
        this.EditTextField(field);
    }

    /// <summary>
    /// For a specimen, the field's own text becomes the serial number, and an empty text prints
    /// nothing.
    /// </summary>
    void EditSerialNumber(GRequest request,GRField field) {
      if(request.IsSpecimen) {
        if(string.IsNullOrEmpty(field.Info))
          return;
        request.SerialNumber.Value = field.Info;
      }

      // With no serial yet, re-reads the stored in-process copy of this request every 250 ms for
      // up to 5 s; if none appears, an empty value is formatted.
      if (string.IsNullOrEmpty(request.SerialNumber.Value)) {
        DateTime startTime = DateTime.Now;
        while(DateTime.Now.Subtract(startTime).TotalMilliseconds < 5000) {
          GRequest reqInProcess = new GRequest();
          if(GGlobal.GDev.FindRequestInProcess(ref request.CashDeskCode,ref request.Code,ref request.LocalPrinterCode,ref request.DistantPrinterCode,ref reqInProcess)
              && !string.IsNullOrEmpty(reqInProcess.SerialNumber.Value)) {
            request.SerialNumber.Value = reqInProcess.SerialNumber.Value;
            break;
          }
          Thread.Sleep(250);
        }
      }

      field.Info = GGBasic.FormatSerialNumberWithLuhnKey(request.SerialNumber.Value,false);
      // If the formatted value splits at '-' into P1-P2-P3: IDPerso prints P1, IDPersoInBarCode10
      // prints P2, IDOtherPersonNumberInBarCode10 prints P3, and IDPersoWithLuhnKey prints P1-P2.
      // IDPersoInBarCode7 and any other split count keep the whole value.
      switch(field.FieldType) {
        case GDeclaration.EFieldType.IDPerso:
          {
            string[] tmp = field.Info.Split(new char[] {'-'});
            if(tmp.Length == 3)
              field.Info = tmp[0];
          }
          break;
        case GDeclaration.EFieldType.IDOtherPersonNumberInBarCode10:
          {
            string[] tmp = field.Info.Split(new char[] {'-'});
            if(tmp.Length == 3)
              field.Info = tmp[2];
          }
          break;
        case GDeclaration.EFieldType.IDPersoInBarCode10:
          {
            string[] tmp = field.Info.Split(new char[] {'-'});
            if(tmp.Length == 3)
              field.Info = tmp[1];
          }
          break;
        case GDeclaration.EFieldType.IDPersoWithLuhnKey:
          {
            string[] tmp = field.Info.Split(new char[] {'-'});
            if(tmp.Length == 3)
              field.Info = tmp[0] + '-' + tmp[1];
          }
          break;
        case GDeclaration.EFieldType.IDPersoInBarCode7:
          break;
      }
      this.EditTextField(field);
    }

    /// <summary>
    /// Makes sure the ticket code collection exists and has an entry, then reads and writes
    /// PermissionSerialNumber on entry 1.
    /// </summary>
    void EditUpidField(GRequest request,GRField field) {
      // The value is written into the ticket (Cod1=0 and Cod2=UPID)
      if(request.RTicketsCodes == null)
        request.RTicketsCodes = new GCollectionGRTicketCode();
      if(request.RTicketsCodes.Count == 0)
        request.RTicketsCodes.Add(new GRTicketCode(),"",null,null);
      if(request.IsSpecimen) {
        if(string.IsNullOrEmpty(field.Info))
          return;
        request.RTicketsCodes[1].PermissionSerialNumber = field.Info;
      }

      // Uses the same 5 s wait with 250 ms retries as EditSerialNumber, reading the in-process
      // copy's permission serial number.
      if(string.IsNullOrEmpty(request.RTicketsCodes[1].PermissionSerialNumber)) {
        DateTime startTime = DateTime.Now;
        while(DateTime.Now.Subtract(startTime).TotalMilliseconds < 5000) {
          GRequest reqInProcess = new GRequest();
          if(GGlobal.GDev.FindRequestInProcess(ref request.CashDeskCode,ref request.Code,ref request.LocalPrinterCode,ref request.DistantPrinterCode,ref reqInProcess)
              && !string.IsNullOrEmpty(reqInProcess.RTicketsCodes[1].PermissionSerialNumber)) {
            request.RTicketsCodes[1].PermissionSerialNumber = reqInProcess.RTicketsCodes[1].PermissionSerialNumber;
            break;
          }
          Thread.Sleep(250);
        }
      }

      field.Info = request.RTicketsCodes[1].PermissionSerialNumber;
      this.EditTextField(field);
    }

    /// <summary>
    /// Positions with the row value first, as WritePositionBuffer does, then sends "prbuf" with the
    /// byte count, followed by the raw encoded bitmap.
    /// </summary>
    void PrintPicture(int x,int y,BWBitmap bitmap) {
      this.WriteStringBuffer("pp {0},{1}",y,x);

      byte[] buf2 = PrbufConverter.Convert(bitmap);
      this.WriteStringBuffer("prbuf {0}",buf2.Length);
      this.WriteBinaryBuffer(buf2);
    }

    /// <summary>
    /// The location returned by PrintContext is passed to PrintPicture as given, without the
    /// millimetre-to-point conversion.
    /// </summary>
    private void EditTextField(GRField field) {
      if(string.IsNullOrEmpty(field.Info))
        return;

      PrintTextParam param = field.MakePrintTextParam();
      PrintTextAnswer answer = _printContext.PrintText(field.Info,field.Location + new SizeF(Printer.dx,Printer.dy),param);
      if(answer == null)
        return;
      BWBitmap bwBitmap = new BWBitmap(answer.bmp,answer.Rotation);
      this.PrintPicture(answer.Location.X,answer.Location.Y,bwBitmap);
    }

    /// <summary>
    /// A position of 5 mm with an offset of 1 mm becomes 48 points.
    /// </summary>
    void WritePositionBuffer(int xpos,int ypos) {
      // xpos and ypos are in mm. We want points.
      this.WriteStringBuffer("pp {0},{1}",(ypos + Printer.dy) * PointsPerMm,(xpos + Printer.dx) * PointsPerMm);
    }

    /// <summary>
    /// Unknown directions map to 1, the same code as Descending.
    /// </summary>
    int GetPrinterDirection(GDeclaration.EFieldWritingDirection dir) {
      switch(dir) {
        case GDeclaration.EFieldWritingDirection.Ascending:
          return 3;
        case GDeclaration.EFieldWritingDirection.Descending:
          return 1;
        case GDeclaration.EFieldWritingDirection.Right:
          return 2;
        case GDeclaration.EFieldWritingDirection.Left:
          return 4;
        default:
          return 1;
      }
    }

    /// <summary>
    /// Unknown formats fall back to "INT2OF5", the same as Interleaved2Of5Check. The bar height is
    /// YDim scaled to points, so 12 mm gives 96.
    /// </summary>
    void EditBarCodeField(GRField field) {
      if(string.IsNullOrEmpty(field.Info))
        return;

      string format;
      switch((GDeclaration.EBarCodeFormat)field.Format) {
        case GDeclaration.EBarCodeFormat.Code128:
        format = "CODE128";
        break;
        case GDeclaration.EBarCodeFormat.Industrial2Of5 :
        format = "C2OF5IND";
        break;
      case GDeclaration.EBarCodeFormat.Interleaved2Of5Check:
        format = "INT2OF5";
        break;
        case GDeclaration.EBarCodeFormat.Code39:
        format = "CODE39";
        break;
        case GDeclaration.EBarCodeFormat.EAN128 :
        format = "EAN128";
        break;
        case GDeclaration.EBarCodeFormat.EAN13:
        format = "EAN13";
        break;
        case GDeclaration.EBarCodeFormat.EAN8:
        format = "EAN8";
        break;
        case GDeclaration.EBarCodeFormat.UPCA:
        format = "UPCA";
        break;
        case GDeclaration.EBarCodeFormat.UPCE :
        format = "UPCE";
        break;
        default:
        format = "INT2OF5";
        break;
      }
      this.WriteStringBuffer("an 1");
      this.WriteStringBuffer("dir {0}",GetPrinterDirection((GDeclaration.EFieldWritingDirection)field.WritingDirection));
      this.WriteStringBuffer("barset \"{0}\",5,2,1,{1}",format,field.YDim * PointsPerMm);
      // The printer's own human-readable line is turned off; when style bit 0 is set, the text is
      // instead drawn as a separate rendered field.
      this.WriteStringBuffer("barfont OFF");
      this.WritePositionBuffer(field.XPos,field.YPos);
      this.WriteStringBuffer("pb \"{0}\"",field.Info);

      if((field.Style & 1) != 0) {
        this.EditReadableBC(field.Info,field.XPos,field.YPos,field.WritingDirection);
      }
    }

    /// <summary>
    /// Written first into each card's freshly cleared buffer, so clipping applies to every later
    /// command of that card.
    /// </summary>
    void PrepareEdit() {
      this.WriteStringBuffer("clip on");
      this.WriteStringBuffer("clip barcode on");
    }

    /// <summary>
    /// Prints the remaining quantity the same way as Edit; it differs only in skipping the
    /// access-control barcode.
    /// </summary>
    public override GDevice.GDeclaration.ERequestStatus Cancel(GRequest request) {
      return this.Edit_(request,true);
    }
    #endregion

    #region comm
    /// <summary>
    /// On failure the buffer is kept and false is returned; Edit_ then marks the request Failed.
    /// </summary>
    bool SendBuffer() {
      try {
        this._comm.SendData(_buffer);
      }
      catch(Exception e) {
        GGlobal.Trace(TraceLevel.Verbose,"Error SendBuffer: " + _buffer.Length + " bytes : " + e.ToString());
        return false;
      }
      GGlobal.Trace(TraceLevel.Verbose,"SendBuffer: " + _buffer.Length + " bytes");
      this.ClearSendBuffer();
      return true;
    }

    void ClearSendBuffer() {
      _buffer = null;
    }

    public void WriteStringBuffer(string format,params object[] args) {
      this.WriteStringBuffer(string.Format(format,args));
    }

    /// <summary>
    /// Every command line ends with a carriage return and is encoded with the system default
    /// encoding.
    /// </summary>
    void WriteStringBuffer(string s) {
      byte[] buf = Encoding.Default.GetBytes(s + "\r");
      this.WriteBinaryBuffer(buf);
    }

    /// <summary>
    /// Each append allocates a new array holding the old content followed by the new bytes.
    /// </summary>
    void WriteBinaryBuffer(params byte[] buf) {
      if(_buffer == null) {
        _buffer = new byte[buf.Length];
        buf.CopyTo(_buffer,0);
      }
      else {
        byte[] buf1 = _buffer;
        _buffer = new byte[buf1.Length + buf.Length];
        buf1.CopyTo(_buffer,0);
        Array.Copy(buf,0,_buffer,buf1.Length,buf.Length);
      }
    }

    /// <summary>
    /// Wraps the text in quotes after "Setup", so "X" is sent as Setup "X".
    /// </summary>
    bool SendSetupCommand(string setupCommand) {
      return this.SendCommand("Setup \"" + setupCommand + "\"");
    }

    /// <summary>
    /// Sends at once, outside the card buffer, and returns false on any send exception.
    /// </summary>
    internal bool SendCommand(string command) {
      byte[] buf = Encoding.Default.GetBytes(command + "\r");
      try {
        this._comm.SendData(buf);
      }
      catch(Exception e) {
        GGlobal.Trace(TraceLevel.Error,"Error SendCommand <" + command + "> : " + e.ToString());
        return false;
      }
      GGlobal.Trace(TraceLevel.Debug,"SendCommand <" + command + ">");
      return true;
    }

    internal void SendCommand(string format,params object[] args) {
      this.SendCommand(string.Format(format,args));
    }

    /// <summary>
    /// Send a command to store a file into printer memory
    /// </summary>
    /// <param name="path">File to send</param>
    internal void LoadFileIntoPrinter(string path) { 

      // Appends a "FILE& LOAD" header with the file name and length, then the file bytes, to
      // whatever is already buffered, and sends everything together.
      FileInfo fi = new FileInfo(path);
      using(FileStream fsr = new FileStream(path,FileMode.Open,FileAccess.Read)) {
        this.WriteStringBuffer("FILE& LOAD \"{0}\",{1}",fi.Name,fsr.Length);
        byte[] buf = new byte[fsr.Length];
        fsr.Read(buf,0,(int)fsr.Length);
        this.WriteBinaryBuffer(buf);
      }

      SendBuffer();
    }
    #endregion
  }

  /// <summary>
  /// Encodes a black-and-white bitmap as a header of 0x40, 0x02 and the big-endian width and
  /// height, followed by each row as alternating run lengths that start with the true colour.
  /// </summary>
  internal class PrbufConverter {
    byte[] _outBuffer;
    int _outIndex;
    BWBitmap _bitmap;

    /// <summary>
    /// Runs on a fresh instance each time, because the output index is per-instance state.
    /// </summary>
    public static byte[] Convert(BWBitmap bitmap) {
      return new PrbufConverter(bitmap).DoConvert();
    }
    private PrbufConverter(BWBitmap bitmap) {
      _bitmap = bitmap;
    }
    byte[] DoConvert() {
      // compact format (format 2)
      //F4 specification handling of the upload image

      _outBuffer = new byte[_bitmap.Height * (_bitmap.Width + 1) + 6]; // enough for worst case
      this.WriteBytes(0x40,0x02); // compressed format
      this.WriteWordBigEndian((ushort)_bitmap.Width);
      this.WriteWordBigEndian((ushort)_bitmap.Height);
      for(int i = 0;i < _bitmap.Height;i++) {
        // Runs are capped at 127, and a capped run is followed by a zero-length run of the other
        // colour. The loop ends only after a true-colour run, so each row has an odd number of
        // runs: an all-false row of width 5 encodes as 0, 5, 0.
        bool bColor = true;
        int j = 0;
        while(bColor || j != _bitmap.Width) {  // Make sure we have an odd number of fields
          int count = 0;
          while(j < _bitmap.Width) {
            if(_bitmap.GetPixel(j,i) != bColor || count == 127)
              break;
            count++;
            j++;
          }
          this.WriteByte((byte)count);
          bColor = !bColor;
        }
      }
      // Trims the worst-case buffer to the bytes actually written.
      byte[] outb1 = new byte[_outIndex];
      Array.Copy(_outBuffer,outb1,_outIndex);
      return outb1;
    }

    void WriteBytes(params byte[] buf) {
      Array.Copy(buf,0,_outBuffer,_outIndex,buf.Length);
      _outIndex += buf.Length;
    }

    void WriteByte(byte value) {
      _outBuffer[_outIndex++] = value;
    }
    /// <summary>
    /// Writes the high byte first on any platform, so 300 becomes 0x01 then 0x2C.
    /// </summary>
    void WriteWordBigEndian(ushort value) {
      byte[] buf = BitConverter.GetBytes(value);
      if(BitConverter.IsLittleEndian)
        Array.Reverse(buf);
      this.WriteBytes(buf);
    }
  }

  /// <summary>
  /// Holds a position and an image name fixed at construction, exposed through read-only
  /// properties.
  /// </summary>
  internal class PrintImageParam {
    int _X;
    int _Y;
    string _image;

    public PrintImageParam(int x,int y,string image) {
      _X = x;
      _Y = y;
      _image = image;
    }

    public int X {
      get { return _X; }
    }
    public int Y {
      get { return _Y; }
    }
    public string Image {
      get { return _image; }
    }
  }
}

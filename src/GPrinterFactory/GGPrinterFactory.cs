/*
 * Turns a printer's type code into the matching driver object. The caller passes a GPrinter, the
 * factory reads its PrinterTypeCode, builds the chosen driver around that same printer and returns
 * it as the shared GPrinterDriver type. Several type codes share one driver class. An unlisted
 * code shows a message box and returns null. No state is kept between calls.
 */
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic;
using GDevice;
using GDrvWinPrinter;
using GUBI401;
using GIER512;
using GIER411;
using GSD360;
using GDrvBarCode;
using GDrvKeyDuo;
using GEvoSB;
using GMEC4100;
using GDrvTM88;
using GDrvXML;
using GDrvPF4USB;
using GDrvCoUnlimited;
using GDrvDTA;
using GDrvVirtualPrinter;
using GDrvKDGate;

namespace GPrinterFactory
{
    /// <summary>
    /// The only member is static, and StandardModule marks the class as a Visual Basic module, so
    /// it is called without creating an instance.
    /// </summary>
    [StandardModule()]
    public sealed class GGPrinterFactory
    {

        /// <summary>
        /// Printer must not be null, because PrinterTypeCode is read before any branch runs. Each
        /// branch passes the same Printer to its driver constructor.
        /// </summary>
        public static GPrinterDriver CreatePrinterDriver(GPrinter Printer)
        {
            // Every branch, including default, assigns this variable, so the single return after
            // the switch always has a value.
            GPrinterDriver PrinterDriver;
            GDeclaration.EPrinterType printerType = Printer.PrinterTypeCode;
            switch (printerType)
            {
                case GDeclaration.EPrinterType.EPTWinPrinter:
                    PrinterDriver = new GDrvWinPrinter.GGDrvWinPrinter(Printer);
                    break;
                // Both codes get the UBI401 driver. Nothing here tells them apart, and the driver
                // receives only the Printer object.
                case GDeclaration.EPrinterType.EPTUBI401:
                case GDeclaration.EPrinterType.PrinterCOM485:
                    PrinterDriver = new GUBI401.GGUBI401(Printer);
                    break;
                case GDeclaration.EPrinterType.EPTIER512:
                    PrinterDriver = new GIER512.GGIER512(Printer);
                    break;
                case GDeclaration.EPrinterType.EPTIER411:
                    PrinterDriver = new GIER411.GGIER411(Printer);
                    break;
                // The three SD codes share one driver. The factory does not pass on which of them
                // matched.
                case GDeclaration.EPrinterType.EPTSD360:
                case GDeclaration.EPrinterType.EPTSD360_3:
                case GDeclaration.EPrinterType.EPTSD370_TX_3:
                    PrinterDriver = new GSD360.GGSD360(Printer);
                    break;
                case GDeclaration.EPrinterType.EPTBCScanner:
                    PrinterDriver = new GDrvBarCode.GPrinterBarCode(Printer);
                    break;
                case GDeclaration.EPrinterType.EPTKeyDuo:
                    PrinterDriver = new GDrvKeyDuo.KeyDuoPrinterDriver(Printer);
                    break;
                case GDeclaration.EPrinterType.EPTEvolisSBT:
                case GDeclaration.EPrinterType.EPTEvolisSB:
                    PrinterDriver = new GEvoSB.GGEvoSB(Printer);
                    break;
                case GDeclaration.EPrinterType.EPTINTERMEC4100:
                case GDeclaration.EPrinterType.EPTINTERMEC3400:
                    PrinterDriver = new GMEC4100.GGMEC4100(Printer);
                    break;
                case GDeclaration.EPrinterType.EPTEpsonTM88:
                    PrinterDriver = new GDrvTM88.GGDrvTM88(Printer);
                    break;
                case GDeclaration.EPrinterType.EPTBGenericXML:
                    PrinterDriver = new GDrvXML.GGDrvXML(Printer);
                    break;
                // The USB, PM43C and F4 Intermec codes all use the PF4 USB driver. The 4100 and
                // 3400 codes use a different one.
                case GDeclaration.EPrinterType.EPTINTERMECPF4_USB:
                case GDeclaration.EPrinterType.EPTINTERMECPM43C:
                case GDeclaration.EPrinterType.EPTINTERMECF4:
                    PrinterDriver = new GDrvPF4USB.F4UsbPrinterDriver(Printer);
                    break;
                // All four CoUnlimited codes, the OPOS one included, map to one driver.
                case GDeclaration.EPrinterType.EPTCoUnlimited1S:
                case GDeclaration.EPrinterType.EPTCoUnlimited3S:
                case GDeclaration.EPrinterType.EPTCoUnlimitedLeporello:
                case GDeclaration.EPrinterType.EPTCOUnlimitedBasicOPOS:
                    PrinterDriver = new GDrvCoUnlimited.GGDrvCoUnlimited(Printer);
                    break;
                case GDeclaration.EPrinterType.EPTVirtualDTA:
                    PrinterDriver = new GDrvDTA.GGDrvDTA(Printer);
                    break;
                case GDeclaration.EPrinterType.EPTVirtualPrinter:
                    PrinterDriver = new GDrvVirtualPrinter.GGDrvVirtualPrinter(Printer);
                    break;
                // The KDGate software variants, with and without logging, and the ticket readers reuse
                // the hardware gate driver.
                case GDeclaration.EPrinterType.EPTKeyDetectorGate:
                case GDeclaration.EPrinterType.EPTMobileReaderGate:
                case GDeclaration.EPrinterType.PrinterKDGateSoftwareNolog:
                case GDeclaration.EPrinterType.TICKETREADER:
                case GDeclaration.EPrinterType.TICKETREADER_H_0_LC2:
                case GDeclaration.EPrinterType.TICKETREADER_SI0:
                    PrinterDriver = new GDrvKDGate.GGDrvKDGate(Printer);
                    break;
                default:
                    // MsgBox is modal and waits for the user to dismiss it, so an unsupported type
                    // stops the calling thread until then.
                    Interaction.MsgBox("PrinterType not supported yet : " + Printer.PrinterTypeCode.ToString());
                    // Callers must check for null before using the result, since no exception
                    // signals an unsupported type.
                    PrinterDriver = null;
                    break;
            }
            return PrinterDriver;
        }
    }
}

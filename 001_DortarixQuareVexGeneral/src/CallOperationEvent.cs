/*
 * Call operations such as help, listen-in, transfers and dial. Each one is numbered by casting its
 * GeneralEvent member, so a value can be cast to or from GeneralEvent.
 */
namespace Dortarix.QuareVex.General
{
    public enum CallOperationEvent
    {
      Extend                    = (int)GeneralEvent.CallOperationExtend,
      Help                      = (int)GeneralEvent.CallOperationHelp,
      ListenIn                  = (int)GeneralEvent.CallOperationListenIn,
      BlindTransfer             = (int)GeneralEvent.CallOperationBlindTransfer,
      Transfer                  = (int)GeneralEvent.CallOperationTransfer,
      TransferOut               = (int)GeneralEvent.CallOperationTransferOut,
      Other                     = (int)GeneralEvent.CallOperationOther,
      BlindTransferOut          = (int)GeneralEvent.CallOperationBlindTransferOut,
      Dial                      = (int)GeneralEvent.CallOperationDial
    }
}

/*
 * Declares the five delegate types behind the host's events. Each takes the sender, which the
 * multicaster sets to the host, and the matching event-argument object carrying one id string.
 */
namespace AxSBAS2001
{
    public delegate void __SBAS2001Ctrl_FormCellPropsAppliedEventHandler(object sender, __SBAS2001Ctrl_FormCellPropsAppliedEvent e);


    public delegate void __SBAS2001Ctrl_AppliedEventHandler(object sender, __SBAS2001Ctrl_AppliedEvent e);


    public delegate void __SBAS2001Ctrl_FormSummaryAppliedEventHandler(object sender, __SBAS2001Ctrl_FormSummaryAppliedEvent e);


    public delegate void __SBAS2001Ctrl_FormQPropsAppliedEventHandler(object sender, __SBAS2001Ctrl_FormQPropsAppliedEvent e);


    public delegate void __SBAS2001Ctrl_BlinkFluxEventHandler(object sender, __SBAS2001Ctrl_BlinkFluxEvent e);
}

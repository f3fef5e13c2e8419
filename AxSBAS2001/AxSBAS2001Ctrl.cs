/*
 * Wraps a COM control, identified by the class id in its attribute, in a Windows Forms AxHost so
 * managed code can call it and handle its events. Every property and method forwards to the typed
 * interface held in ocx, and throws InvalidActiveXStateException while ocx is null. AxHost calls
 * AttachInterfaces to fill ocx and then CreateSink to connect the event multicaster, so the
 * interface must exist before the sink is connected. When the control calls its outgoing
 * interface, the multicaster receives the call, wraps the string id in an event-argument object
 * and has the host invoke the matching .NET event, with the host as sender.
 */
namespace AxSBAS2001
{
    using System;
    using System.Windows.Forms;
    using System.Runtime.InteropServices;
    using System.ComponentModel;
    
    
    [System.Windows.Forms.AxHost.ClsidAttribute("{a411599e-7919-4254-8873-4de951ac207c}")]
    [System.ComponentModel.DefaultEvent("FormCellPropsApplied")]
    [System.ComponentModel.DesignTimeVisibleAttribute(true)]
    public partial class AxSBAS2001Ctrl : System.Windows.Forms.AxHost
    {
        /// <summary>
        /// Typed interface onto the live control; it stays null until AttachInterfaces (or EndInit,
        /// for a managed engine) has set it, so every member below first checks it and throws
        /// InvalidActiveXStateException instead of failing with a null reference.
        /// </summary>
        private SBAS2001._SBAS2001Ctrl ocx;
        
        /// <summary>
        /// Receives the control's outgoing calls and turns each into a .NET event on this host; it
        /// is created in CreateSink, or in EndInit when a managed engine is attached.
        /// </summary>
        private AxSBAS2001CtrlEventMulticaster eventMulticaster;
        
        /// <summary>
        /// Connection that CreateSink makes between the control's event source and the multicaster;
        /// DetachSink disconnects it. It stays null if CreateSink failed, and the Disconnect call
        /// in DetachSink then throws, which is caught there.
        /// </summary>
        private System.Windows.Forms.AxHost.ConnectionPointCookie cookie;
        
        /// <summary>
        /// Backing delegate for FormCellPropsApplied: null when nobody is subscribed, otherwise the
        /// combined invocation list. The add and remove accessors replace it only through
        /// compare-and-swap, and RaiseOnFormCellPropsApplied reads it to fire the event.
        /// </summary>
        private __SBAS2001Ctrl_FormCellPropsAppliedEventHandler FormCellPropsAppliedEvent;

        /// <summary>
        /// Backing list for Applied, updated and read the same way as the other event fields;
        /// RaiseOnApplied invokes it.
        /// </summary>
        private __SBAS2001Ctrl_AppliedEventHandler AppliedEvent;

        /// <summary>
        /// Backing list for FormSummaryApplied; null until the first handler is added and null
        /// again after the last one is removed.
        /// </summary>
        private __SBAS2001Ctrl_FormSummaryAppliedEventHandler FormSummaryAppliedEvent;

        /// <summary>
        /// Backing list for FormQPropsApplied, fired from RaiseOnFormQPropsApplied with the flux id
        /// the control reports.
        /// </summary>
        private __SBAS2001Ctrl_FormQPropsAppliedEventHandler FormQPropsAppliedEvent;

        /// <summary>
        /// Backing list for BlinkFlux, the fifth of the five events the multicaster can raise.
        /// </summary>
        private __SBAS2001Ctrl_BlinkFluxEventHandler BlinkFluxEvent;
        
        /// <summary>
        /// Passes the control's class id string to AxHost, which uses it to create the underlying
        /// COM control; ocx is still null at this point, so the members below cannot be used until
        /// the interface has been attached.
        /// </summary>
        public AxSBAS2001Ctrl() : 
                base("a411599e-7919-4254-8873-4de951ac207c")
        {
        }
        
        /// <summary>
        /// Hidden keeps the designer from writing this value into generated initialization code, so
        /// the value lives only in the running control and is not stored in the form's code.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(1745027073)]
        public virtual short QUnitsofMeasurement
        {
            // Reads straight from the control on every access; nothing is cached in the wrapper,
            // so the result reflects any change the control made on its own.
            get
            {
                // ocx is null before the control is attached or if the cast in AttachInterfaces
                // failed; this guard turns that case into an AxHost exception naming the property
                // and the kind of access.
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("QUnitsofMeasurement", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.QUnitsofMeasurement;
            }
            // Writes go straight to the control with no range check here, so any short value is
            // passed through and the control decides what to do with it.
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("QUnitsofMeasurement", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.QUnitsofMeasurement = value;
            }
        }
        
        /// <summary>
        /// Same pattern as QUnitsofMeasurement: hidden from designer serialization and forwarded to
        /// the control on each get and set.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(1745027072)]
        public virtual short UncertaintyMethod
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("UncertaintyMethod", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.UncertaintyMethod;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("UncertaintyMethod", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The value is forwarded unchanged; whether the control accepts it is decided
                // inside the control, not in this wrapper.
                this.ocx.UncertaintyMethod = value;
            }
        }
        
        /// <summary>
        /// Subscribers receive the host as sender and the cell id the control reported; the
        /// DefaultEvent attribute on the class makes this the event the designer wires on a
        /// double-click.
        /// </summary>
        public event __SBAS2001Ctrl_FormCellPropsAppliedEventHandler FormCellPropsApplied
        {
            add
            {
                __SBAS2001Ctrl_FormCellPropsAppliedEventHandler formCellPropsAppliedHandler;
                __SBAS2001Ctrl_FormCellPropsAppliedEventHandler previous;
                __SBAS2001Ctrl_FormCellPropsAppliedEventHandler combined;

                formCellPropsAppliedHandler = this.FormCellPropsAppliedEvent;
                // Lock-free add: combine the new handler into a snapshot of the list, then install
                // the result only if the field still holds that snapshot. If another thread
                // changed the field in between, CompareExchange returns the newer list, which
                // differs from previous, and the loop retries on it. For example, if handlers A
                // and B are added at the same moment, one swap fails and retries, so the final
                // list holds both A and B and neither is lost.
                do
                {
                    previous = formCellPropsAppliedHandler;
                    // Combine with a null previous returns value itself, so the first subscriber
                    // becomes the whole list; adding the same handler twice puts it in the list
                    // twice, and it then runs twice per raise.
                    combined = (__SBAS2001Ctrl_FormCellPropsAppliedEventHandler) System.Delegate.Combine(previous, value);
                    // Installs combined only if the field still equals previous, and in every case
                    // returns what the field held before the call, which the loop condition tests.
                    formCellPropsAppliedHandler = System.Threading.Interlocked.CompareExchange(
                        ref this.FormCellPropsAppliedEvent, combined, previous);
                } while ((object)formCellPropsAppliedHandler != (object)previous);
            }
            // Remove mirrors add and uses the same snapshot-and-swap retry loop.
            remove
            {
                __SBAS2001Ctrl_FormCellPropsAppliedEventHandler formCellPropsAppliedHandler;
                __SBAS2001Ctrl_FormCellPropsAppliedEventHandler previous;
                __SBAS2001Ctrl_FormCellPropsAppliedEventHandler removed;

                formCellPropsAppliedHandler = this.FormCellPropsAppliedEvent;
                do
                {
                    previous = formCellPropsAppliedHandler;
                    // Delegate.Remove drops the last occurrence of value. If value is not in the
                    // list, the same list comes back. Removing the only handler yields null, so
                    // the raise method sees no subscribers.
                    removed = (__SBAS2001Ctrl_FormCellPropsAppliedEventHandler) System.Delegate.Remove(previous, value);
                    formCellPropsAppliedHandler = System.Threading.Interlocked.CompareExchange(
                        ref this.FormCellPropsAppliedEvent, removed, previous);
                } while ((object)formCellPropsAppliedHandler != (object)previous);
            }
        }

        public event __SBAS2001Ctrl_AppliedEventHandler Applied
        {
            add
            {
                __SBAS2001Ctrl_AppliedEventHandler appliedHandler;
                __SBAS2001Ctrl_AppliedEventHandler previous;
                __SBAS2001Ctrl_AppliedEventHandler combined;

                appliedHandler = this.AppliedEvent;
                // The loop ends only after a successful swap, tested by reference: the casts to
                // object bypass the delegate == operator, which compares invocation lists rather
                // than identity.
                do
                {
                    previous = appliedHandler;
                    combined = (__SBAS2001Ctrl_AppliedEventHandler) System.Delegate.Combine(previous, value);
                    appliedHandler = System.Threading.Interlocked.CompareExchange(
                        ref this.AppliedEvent, combined, previous);
                } while ((object)appliedHandler != (object)previous);
            }
            // Removing a handler that was never added leaves the field as it was, because Remove
            // returns the same list and the swap writes it back.
            remove
            {
                __SBAS2001Ctrl_AppliedEventHandler appliedHandler;
                __SBAS2001Ctrl_AppliedEventHandler previous;
                __SBAS2001Ctrl_AppliedEventHandler removed;

                appliedHandler = this.AppliedEvent;
                do
                {
                    previous = appliedHandler;
                    removed = (__SBAS2001Ctrl_AppliedEventHandler) System.Delegate.Remove(previous, value);
                    appliedHandler = System.Threading.Interlocked.CompareExchange(
                        ref this.AppliedEvent, removed, previous);
                } while ((object)appliedHandler != (object)previous);
            }
        }

        /// <summary>
        /// Passes on the alternative id that the control sends with this notification.
        /// </summary>
        public event __SBAS2001Ctrl_FormSummaryAppliedEventHandler FormSummaryApplied
        {
            add
            {
                __SBAS2001Ctrl_FormSummaryAppliedEventHandler formSummaryAppliedHandler;
                __SBAS2001Ctrl_FormSummaryAppliedEventHandler previous;
                __SBAS2001Ctrl_FormSummaryAppliedEventHandler combined;

                formSummaryAppliedHandler = this.FormSummaryAppliedEvent;
                do
                {
                    previous = formSummaryAppliedHandler;
                    combined = (__SBAS2001Ctrl_FormSummaryAppliedEventHandler) System.Delegate.Combine(previous, value);
                    // If the swap fails, the list that won the race is kept in
                    // formSummaryAppliedHandler, and the next pass combines value into that list.
                    formSummaryAppliedHandler = System.Threading.Interlocked.CompareExchange(
                        ref this.FormSummaryAppliedEvent, combined, previous);
                } while ((object)formSummaryAppliedHandler != (object)previous);
            }
            remove
            {
                __SBAS2001Ctrl_FormSummaryAppliedEventHandler formSummaryAppliedHandler;
                __SBAS2001Ctrl_FormSummaryAppliedEventHandler previous;
                __SBAS2001Ctrl_FormSummaryAppliedEventHandler removed;

                formSummaryAppliedHandler = this.FormSummaryAppliedEvent;
                do
                {
                    previous = formSummaryAppliedHandler;
                    removed = (__SBAS2001Ctrl_FormSummaryAppliedEventHandler) System.Delegate.Remove(previous, value);
                    formSummaryAppliedHandler = System.Threading.Interlocked.CompareExchange(
                        ref this.FormSummaryAppliedEvent, removed, previous);
                } while ((object)formSummaryAppliedHandler != (object)previous);
            }
        }

        /// <summary>
        /// Passes on the flux id the control sends; handlers run synchronously inside the control's
        /// call into the multicaster, so a slow handler holds up that call.
        /// </summary>
        public event __SBAS2001Ctrl_FormQPropsAppliedEventHandler FormQPropsApplied
        {
            add
            {
                __SBAS2001Ctrl_FormQPropsAppliedEventHandler formQPropsAppliedHandler;
                __SBAS2001Ctrl_FormQPropsAppliedEventHandler previous;
                __SBAS2001Ctrl_FormQPropsAppliedEventHandler combined;

                formQPropsAppliedHandler = this.FormQPropsAppliedEvent;
                do
                {
                    previous = formQPropsAppliedHandler;
                    combined = (__SBAS2001Ctrl_FormQPropsAppliedEventHandler) System.Delegate.Combine(previous, value);
                    formQPropsAppliedHandler = System.Threading.Interlocked.CompareExchange(
                        ref this.FormQPropsAppliedEvent, combined, previous);
                } while ((object)formQPropsAppliedHandler != (object)previous);
            }
            remove
            {
                __SBAS2001Ctrl_FormQPropsAppliedEventHandler formQPropsAppliedHandler;
                __SBAS2001Ctrl_FormQPropsAppliedEventHandler previous;
                __SBAS2001Ctrl_FormQPropsAppliedEventHandler removed;

                formQPropsAppliedHandler = this.FormQPropsAppliedEvent;
                do
                {
                    previous = formQPropsAppliedHandler;
                    removed = (__SBAS2001Ctrl_FormQPropsAppliedEventHandler) System.Delegate.Remove(previous, value);
                    formQPropsAppliedHandler = System.Threading.Interlocked.CompareExchange(
                        ref this.FormQPropsAppliedEvent, removed, previous);
                } while ((object)formQPropsAppliedHandler != (object)previous);
            }
        }

        /// <summary>
        /// Passes on the flux id sent with the control's BlinkFlux call.
        /// </summary>
        public event __SBAS2001Ctrl_BlinkFluxEventHandler BlinkFlux
        {
            add
            {
                __SBAS2001Ctrl_BlinkFluxEventHandler blinkFluxHandler;
                __SBAS2001Ctrl_BlinkFluxEventHandler previous;
                __SBAS2001Ctrl_BlinkFluxEventHandler combined;

                blinkFluxHandler = this.BlinkFluxEvent;
                do
                {
                    previous = blinkFluxHandler;
                    combined = (__SBAS2001Ctrl_BlinkFluxEventHandler) System.Delegate.Combine(previous, value);
                    blinkFluxHandler = System.Threading.Interlocked.CompareExchange(
                        ref this.BlinkFluxEvent, combined, previous);
                } while ((object)blinkFluxHandler != (object)previous);
            }
            // A handler removed while a raise is already invoking the list can still run in that
            // round, because delegate lists are immutable and the raise holds the old one.
            remove
            {
                __SBAS2001Ctrl_BlinkFluxEventHandler blinkFluxHandler;
                __SBAS2001Ctrl_BlinkFluxEventHandler previous;
                __SBAS2001Ctrl_BlinkFluxEventHandler removed;

                blinkFluxHandler = this.BlinkFluxEvent;
                do
                {
                    previous = blinkFluxHandler;
                    removed = (__SBAS2001Ctrl_BlinkFluxEventHandler) System.Delegate.Remove(previous, value);
                    blinkFluxHandler = System.Threading.Interlocked.CompareExchange(
                        ref this.BlinkFluxEvent, removed, previous);
                } while ((object)blinkFluxHandler != (object)previous);
            }
        }
        
        /// <summary>
        /// Forwards the cell id and status to the control. Status is passed by reference, so
        /// whatever value the control leaves in it is visible to the caller after the call returns.
        /// </summary>
        public virtual void EditCellProps(string id, ref short status)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EditCellProps", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.EditCellProps(id, ref status);
        }
        
        /// <summary>
        /// Returns the control's short result unchanged; the wrapper does not interpret it.
        /// </summary>
        public virtual short MassForceBalance()
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MassForceBalance", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.MassForceBalance();
        }
        
        /// <summary>
        /// Like MassForceBalance, a parameterless call whose short result comes straight from the
        /// control.
        /// </summary>
        public virtual short MassDepend()
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MassDepend", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.MassDepend();
        }
        
        /// <summary>
        /// Same ref-status convention as EditCellProps, applied to the collapsed-cell id it is
        /// given.
        /// </summary>
        public virtual void EditCollapsedCellProps(string id, ref short status)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EditCollapsedCellProps", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.EditCollapsedCellProps(id, ref status);
        }
        
        /// <summary>
        /// Same ref-status convention as EditCellProps, taking a flux id.
        /// </summary>
        public virtual void EditFluxProps(string id, ref short status)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EditFluxProps", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.EditFluxProps(id, ref status);
        }
        
        /// <summary>
        /// The file name is passed to the control as given, and the bool result is the control's
        /// own. A failing HRESULT from the control would surface as a COMException instead of a
        /// false result.
        /// </summary>
        public virtual bool SaveData(string fileName)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SaveData", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SaveData(fileName);
        }
        
        /// <summary>
        /// Counterpart of SaveData: the name goes in and the control's bool result comes out, with
        /// nothing checked or cached here.
        /// </summary>
        public virtual bool LoadData(string fileName)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("LoadData", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.LoadData(fileName);
        }
        
        /// <summary>
        /// The string result and the success flag both come from the control; the flag is written
        /// back through the ref parameter.
        /// </summary>
        public virtual string CreateAlternative(string label, ref bool success)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CreateAlternative", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.CreateAlternative(label, ref success);
        }
        
        /// <summary>
        /// Takes a source id and a label for the copy and returns the control's string result, with
        /// success written back through the ref flag as in CreateAlternative.
        /// </summary>
        public virtual string CopyAlternative(string sourceId, string destinationLabel, ref bool success)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CopyAlternative", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.CopyAlternative(sourceId, destinationLabel, ref success);
        }
        
        /// <summary>
        /// Calls the control's Clear with no arguments and no result; the wrapper holds no cached
        /// data of its own to reset.
        /// </summary>
        public virtual void Clear()
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Clear", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.Clear();
        }
        
        public virtual bool RemoveAlternative(string id)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RemoveAlternative", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.RemoveAlternative(id);
        }
        
        /// <summary>
        /// Returns the control's Alternative object for the id as the interop type, not wrapped in
        /// any managed class.
        /// </summary>
        public virtual SBAS2001.Alternative GetAlternative(string id)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetAlternative", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetAlternative(id);
        }
        
        /// <summary>
        /// The count is fetched from the control on each call rather than tracked here.
        /// </summary>
        public virtual int GetNumberAlternatives()
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetNumberAlternatives", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetNumberAlternatives();
        }
        
        /// <summary>
        /// Passes the id to the control and returns the Alternative object the control hands back.
        /// </summary>
        public virtual SBAS2001.Alternative SetCurrentAlternative(string id)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetCurrentAlternative", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SetCurrentAlternative(id);
        }
        
        /// <summary>
        /// Takes the parent cell id first and the collapsed cell id second; the bool result is the
        /// control's.
        /// </summary>
        public virtual bool AddCollapsedCell(string parentCellId, string collapsedCellId)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddCollapsedCell", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AddCollapsedCell(parentCellId, collapsedCellId);
        }
        
        /// <summary>
        /// Forwarded without arguments; the wrapper records nothing, so any checkpoint exists only
        /// inside the control.
        /// </summary>
        public virtual void CheckPoint()
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CheckPoint", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.CheckPoint();
        }
        
        /// <summary>
        /// Undo and Redo also forward with no arguments; any history they step through is kept by
        /// the control.
        /// </summary>
        public virtual void Undo()
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Undo", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.Undo();
        }
        
        public virtual void Redo()
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Redo", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.Redo();
        }
        
        /// <summary>
        /// Same ref-status convention as EditCellProps, keyed by an alternative id.
        /// </summary>
        public virtual void EditSummary(string alternativeId, ref short status)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EditSummary", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.EditSummary(alternativeId, ref status);
        }
        
        /// <summary>
        /// AxHost calls this after AttachInterfaces. The multicaster is built first because the
        /// cookie needs it as the sink object implementing the control's source interface.
        /// </summary>
        protected override void CreateSink()
        {
            // Any exception while connecting is caught and ignored; the host still works, but none
            // of the five events will fire.
            try
            {
                this.eventMulticaster = new AxSBAS2001CtrlEventMulticaster(this);
                // ConnectionPointCookie finds the control's connection point for __SBAS2001Ctrl
                // and registers the multicaster on it; from then on the control's outgoing calls
                // land in the multicaster.
                this.cookie = new System.Windows.Forms.AxHost.ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(SBAS2001.__SBAS2001Ctrl));
            }
            catch (System.Exception)
            {
            }
        }
        
        /// <summary>
        /// Disconnect unregisters the multicaster, so the control stops calling it.
        /// </summary>
        protected override void DetachSink()
        {
            // Exceptions are swallowed here, including the one raised when cookie is null because
            // CreateSink never connected.
            try
            {
                this.cookie.Disconnect();
            }
            catch (System.Exception)
            {
            }
        }
        
        /// <summary>
        /// GetOcx returns the underlying COM object, and the cast asks it for the typed
        /// _SBAS2001Ctrl interface.
        /// </summary>
        protected override void AttachInterfaces()
        {
            // If the cast fails, the exception is swallowed and ocx stays null, so every later
            // property or method call throws InvalidActiveXStateException instead.
            try
            {
                this.ocx = ((SBAS2001._SBAS2001Ctrl)(this.GetOcx()));
            }
            catch (System.Exception)
            {
            }
        }
        
        /// <summary>
        /// Called by the multicaster; runs every subscribed handler synchronously in the order they
        /// were added, and does nothing when there are none.
        /// </summary>
        internal void RaiseOnFormCellPropsApplied(object sender, __SBAS2001Ctrl_FormCellPropsAppliedEvent e)
        {
            // The null check skips the call when nobody is subscribed, because invoking a null
            // delegate would throw.
            if ((this.FormCellPropsAppliedEvent != null))
            {
                this.FormCellPropsAppliedEvent(sender, e);
            }
        }

        /// <summary>
        /// Same pattern for Applied; an exception from a handler propagates out of this method and
        /// out of the multicaster's callback.
        /// </summary>
        internal void RaiseOnApplied(object sender, __SBAS2001Ctrl_AppliedEvent e)
        {
            if ((this.AppliedEvent != null))
            {
                this.AppliedEvent(sender, e);
            }
        }

        /// <summary>
        /// Same pattern for FormSummaryApplied; sender is what the multicaster passes, which is the
        /// host itself.
        /// </summary>
        internal void RaiseOnFormSummaryApplied(object sender, __SBAS2001Ctrl_FormSummaryAppliedEvent e)
        {
            if ((this.FormSummaryAppliedEvent != null))
            {
                this.FormSummaryAppliedEvent(sender, e);
            }
        }

        /// <summary>
        /// Same pattern for FormQPropsApplied.
        /// </summary>
        internal void RaiseOnFormQPropsApplied(object sender, __SBAS2001Ctrl_FormQPropsAppliedEvent e)
        {
            if ((this.FormQPropsAppliedEvent != null))
            {
                this.FormQPropsAppliedEvent(sender, e);
            }
        }

        /// <summary>
        /// Same pattern for BlinkFlux, the last of the five raise methods.
        /// </summary>
        internal void RaiseOnBlinkFlux(object sender, __SBAS2001Ctrl_BlinkFluxEvent e)
        {
            if ((this.BlinkFluxEvent != null))
            {
                this.BlinkFluxEvent(sender, e);
            }
        }
    }
    
    /// <summary>
    /// Event data for FormCellPropsApplied: holds the cell id string exactly as the control passed
    /// it, in a public field rather than a property.
    /// </summary>
    public class __SBAS2001Ctrl_FormCellPropsAppliedEvent
    {
        
        public string cellId;
        
        public __SBAS2001Ctrl_FormCellPropsAppliedEvent(string cellId)
        {
            this.cellId = cellId;
        }
    }
    
    /// <summary>
    /// Applied, FormQPropsApplied and BlinkFlux each carry a flux id, each in its own argument
    /// class, so handlers for one event cannot be attached to another.
    /// </summary>
    public class __SBAS2001Ctrl_AppliedEvent
    {
        
        /// <summary>
        /// Flux id as passed by the control, with no copying or checking.
        /// </summary>
        public string fluxId;
        
        public __SBAS2001Ctrl_AppliedEvent(string fluxId)
        {
            this.fluxId = fluxId;
        }
    }
    
    /// <summary>
    /// Carries the alternative id passed with FormSummaryApplied.
    /// </summary>
    public class __SBAS2001Ctrl_FormSummaryAppliedEvent
    {
        
        public string alternativeId;
        
        public __SBAS2001Ctrl_FormSummaryAppliedEvent(string alternativeId)
        {
            this.alternativeId = alternativeId;
        }
    }
    
    /// <summary>
    /// Carries the flux id passed with FormQPropsApplied.
    /// </summary>
    public class __SBAS2001Ctrl_FormQPropsAppliedEvent
    {

        public string fluxId;
        
        public __SBAS2001Ctrl_FormQPropsAppliedEvent(string fluxId)
        {
            this.fluxId = fluxId;
        }
    }
    
    /// <summary>
    /// Carries the flux id passed with BlinkFlux.
    /// </summary>
    public class __SBAS2001Ctrl_BlinkFluxEvent
    {

        public string fluxId;
        
        public __SBAS2001Ctrl_BlinkFluxEvent(string fluxId)
        {
            this.fluxId = fluxId;
        }
    }
    
    /// <summary>
    /// ClassInterfaceType.None makes COM see only the __SBAS2001Ctrl interface this class
    /// implements, which is the interface the connection point expects from a sink.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class AxSBAS2001CtrlEventMulticaster : SBAS2001.__SBAS2001Ctrl
    {
        
        /// <summary>
        /// Host whose raise methods each callback calls; it is set once in the constructor.
        /// </summary>
        private AxSBAS2001Ctrl parent;
        
        public AxSBAS2001CtrlEventMulticaster(AxSBAS2001Ctrl parent)
        {
            this.parent = parent;
        }
        
        /// <summary>
        /// Each callback wraps its string in a new event-argument object and passes the host, not
        /// the multicaster, as sender, so handlers see the control they subscribed to.
        /// </summary>
        public virtual void FormCellPropsApplied(string cellId)
        {
            this.parent.RaiseOnFormCellPropsApplied(this.parent, new __SBAS2001Ctrl_FormCellPropsAppliedEvent(cellId));
        }

        /// <summary>
        /// Forwards the flux id to RaiseOnApplied in the same way.
        /// </summary>
        public virtual void Applied(string fluxId)
        {
            this.parent.RaiseOnApplied(this.parent, new __SBAS2001Ctrl_AppliedEvent(fluxId));
        }

        /// <summary>
        /// Forwards the alternative id to RaiseOnFormSummaryApplied.
        /// </summary>
        public virtual void FormSummaryApplied(string alternativeId)
        {
            this.parent.RaiseOnFormSummaryApplied(this.parent, new __SBAS2001Ctrl_FormSummaryAppliedEvent(alternativeId));
        }

        /// <summary>
        /// Forwards the flux id to RaiseOnFormQPropsApplied.
        /// </summary>
        public virtual void FormQPropsApplied(string fluxId)
        {
            this.parent.RaiseOnFormQPropsApplied(this.parent, new __SBAS2001Ctrl_FormQPropsAppliedEvent(fluxId));
        }

        /// <summary>
        /// Forwards the flux id to RaiseOnBlinkFlux.
        /// </summary>
        public virtual void BlinkFlux(string fluxId)
        {
            this.parent.RaiseOnBlinkFlux(this.parent, new __SBAS2001Ctrl_BlinkFluxEvent(fluxId));
        }
    }
}

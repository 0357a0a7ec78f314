/*
 * A named object-store command that appends a programming row to a list the caller supplies. The
 * caller sets ProgrammingItemList, ProgrammingRowData and ProgramDataInterfaceType before
 * execution. DoExecute, the CommandBase override, does nothing unless the list, the type and the
 * store's domain object manager are all present; a null ObjectStore makes the ?. yield a null
 * manager.
 */
using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;
using System;
using System.Collections.Generic;
using Draviria.MotorProgrammingData;

namespace ProgrammingUI.Commands
{
   public class SetProgrammingValueCommand :CommandBase
   {
       private IList<IProgrammingRowData> mProgrammingItemList;
       private IProgrammingRowData mProgrammingRowData;
       private Type mProgramDataInterfaceType;
        public SetProgrammingValueCommand(IObjectStore objectStore)
            : base(objectStore)
        {
        }

       public override string CommandName
       {
           get 
           {
               return "SetProgrammingValue";
           }
       }

       public IList<IProgrammingRowData> ProgrammingItemList
       {
           set 
           {
               mProgrammingItemList = value;
           }
           get 
           {
               return mProgrammingItemList;
           }
       }

       public IProgrammingRowData ProgrammingRowData
       {
           set 
           {
                mProgrammingRowData = value;
           }
           get 
           {
               return mProgrammingRowData;
           }
       }
       
       public Type ProgramDataInterfaceType
       {
           set 
           {
               mProgramDataInterfaceType = value;
           }
           get 
           {
               return mProgramDataInterfaceType;
           }
       }

       protected override void DoExecute()
       {
           IDomainObjectManager manager = ObjectStore?.DomainObjectManager;
           if ((mProgrammingItemList != null && mProgramDataInterfaceType != null && manager != null))
           {
               // The append happens only if the manager creates an object that implements
               // IProgrammingRowData for the given type; otherwise as yields null and the list is
               // left unchanged.
               IProgrammingRowData rowData = manager.CreateDomainObject(mProgramDataInterfaceType) as IProgrammingRowData;
               if (rowData != null)
               {
                   // The entry added to the list is the ProgrammingRowData property value, not the
                   // object just created.
                   rowData = mProgrammingRowData;
                   mProgrammingItemList.Add(rowData);
               }
           }
       }
    }
}

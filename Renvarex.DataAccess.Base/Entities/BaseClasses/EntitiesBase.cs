/*
 * Wraps a sequence of entities and makes the wrapper itself enumerable. Derived classes can read
 * or replace the backing sequence through the protected property, and both the generic and
 * non-generic enumerators delegate to it.
 */
using System.Collections;
using System.Collections.Generic;

namespace Renvarex.DataAccess.Entities.BaseClasses {
    
    public abstract class EntitiesBase<TEntity> : IEnumerable<TEntity> where TEntity : EntityBase {

        private IEnumerable<TEntity> _internalStore;

        public EntitiesBase(IEnumerable<TEntity> store) {
            // Only the reference is stored, not a copy, so later changes to the passed sequence
            // appear when enumerating.
            this._internalStore = store;
        }
        protected IEnumerable<TEntity> InternalStore {
            get { return _internalStore; }
            set { _internalStore = value; }
        }
        public IEnumerator<TEntity> GetEnumerator() {
            return _internalStore.GetEnumerator();
        }
        public IEnumerator GetEnumerator1() {
            return ((IEnumerable)_internalStore).GetEnumerator();
        }
        IEnumerator IEnumerable.GetEnumerator() {
            return this.GetEnumerator1();
        }
    }

}

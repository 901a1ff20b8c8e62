using System;

namespace Risikoaggregation.Annotations {
  /// <summary>
  /// Flags combine bitwise. UpdatedContent includes the ModifyExistingContent bit, so adding
  /// elements implies modifying content.
  /// </summary>
  [Flags]
  public enum CollectionAccessType {
    /// <summary>Method does not use or modify content of the collection</summary>
    None = 0,

    /// <summary>Method only reads content of the collection but does not modify it</summary>
    Read = 1,

    /// <summary>Method can change content of the collection but does not add new elements</summary>
    ModifyExistingContent = 2,

    /// <summary>Method can add new elements to the collection</summary>
    UpdatedContent = ModifyExistingContent | 4
  }

  /// <summary>
  /// Plain values, not flags, so only one condition applies at a time.
  /// </summary>
  public enum AssertionConditionType
  {
      /// <summary>Indicates that the marked parameter should be evaluated to true</summary>
      IS_TRUE = 0,

      /// <summary>Indicates that the marked parameter should be evaluated to false</summary>
      IS_FALSE = 1,

      /// <summary>Indicates that the marked parameter should be evaluated to null value</summary>
      IS_NULL = 2,

      /// <summary>Indicates that the marked parameter should be evaluated to not null value</summary>
      IS_NOT_NULL = 3,
  }

  [Flags]
  public enum ImplicitUseKindFlags {
    /// <summary>
    /// Default sets bits 1, 2 and 4, which is 7, and leaves out
    /// InstantiatedNoFixedConstructorSignature.
    /// </summary>
    Default = Access | Assign | InstantiatedWithFixedConstructorSignature,

    Access = 1,

    Assign = 2,

    InstantiatedWithFixedConstructorSignature = 4,

    InstantiatedNoFixedConstructorSignature = 8,
  }

  [Flags]
  public enum ImplicitUseTargetFlags {
    Default = Itself,

    Itself = 1,

    Members = 2,

    /// <summary>
    /// Both bits together, 3, meaning the type itself and its members.
    /// </summary>
    WithMembers = Itself | Members
  }

  [AttributeUsage(AttributeTargets.Method | AttributeTargets.Parameter | AttributeTargets.Property |
                  AttributeTargets.Delegate | AttributeTargets.Field)]
  public sealed class NotNullAttribute : Attribute { }

  [AttributeUsage(AttributeTargets.All)]
  public sealed class UsedImplicitlyAttribute : Attribute { }

  [AttributeUsage(AttributeTargets.Method)]
  public sealed class NotifyPropertyChangedInvocatorAttribute : Attribute { }
}

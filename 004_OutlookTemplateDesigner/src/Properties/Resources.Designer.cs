namespace OutlookTemplateDesigner.Properties {

  /// <summary>
  ///   A strongly-typed resource class, for looking up localized strings, etc.
  /// </summary>
  [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")]
  [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
  [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
  internal class Resources {

    private static global::System.Resources.ResourceManager resourceMan;

    private static global::System.Globalization.CultureInfo resourceCulture;

    internal Resources() {
    }

    [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
    internal static global::System.Resources.ResourceManager ResourceManager {
      get {
        if (object.ReferenceEquals(resourceMan, null)) {
          resourceMan = new global::System.Resources.ResourceManager("OutlookTemplateDesigner.Properties.Resources", typeof(Resources).Assembly);
        }
        return resourceMan;
      }
    }

    [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
    internal static global::System.Globalization.CultureInfo Culture {
      get {
        return resourceCulture;
      }
      set {
        resourceCulture = value;
      }
    }

    internal static System.Drawing.Bitmap bookmark_24 {
      get {
        object obj = ResourceManager.GetObject("bookmark_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap character_bold_24 {
      get {
        object obj = ResourceManager.GetObject("character_bold_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap character_color_24 {
      get {
        object obj = ResourceManager.GetObject("character_color_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap character_color_highlight_24 {
      get {
        object obj = ResourceManager.GetObject("character_color_highlight_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap character_italic_24 {
      get {
        object obj = ResourceManager.GetObject("character_italic_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap character_strikethrough_small_24 {
      get {
        object obj = ResourceManager.GetObject("character_strikethrough_small_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap character_subscript_small_24 {
      get {
        object obj = ResourceManager.GetObject("character_subscript_small_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap character_superscript_small_24 {
      get {
        object obj = ResourceManager.GetObject("character_superscript_small_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap character_underline_24 {
      get {
        object obj = ResourceManager.GetObject("character_underline_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap clear_24 {
      get {
        object obj = ResourceManager.GetObject("clear_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap clipboard_copy_24 {
      get {
        object obj = ResourceManager.GetObject("clipboard_copy_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap clipboard_cut_24 {
      get {
        object obj = ResourceManager.GetObject("clipboard_cut_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap clipboard_paste_48 {
      get {
        object obj = ResourceManager.GetObject("clipboard_paste_48", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap command_redo_2_24 {
      get {
        object obj = ResourceManager.GetObject("command_redo_2_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap command_undo_2_24 {
      get {
        object obj = ResourceManager.GetObject("command_undo_2_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap control_signature_48 {
      get {
        object obj = ResourceManager.GetObject("control_signature_48", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap find_24 {
      get {
        object obj = ResourceManager.GetObject("find_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap font_decrease_24 {
      get {
        object obj = ResourceManager.GetObject("font_decrease_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap font_increase_24 {
      get {
        object obj = ResourceManager.GetObject("font_increase_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap html_48 {
      get {
        object obj = ResourceManager.GetObject("html_48", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap lhorizontal_line_24 {
      get {
        object obj = ResourceManager.GetObject("lhorizontal_line_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap link_24 {
      get {
        object obj = ResourceManager.GetObject("link_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap link_broken_24 {
      get {
        object obj = ResourceManager.GetObject("link_broken_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap list_bullets_24 {
      get {
        object obj = ResourceManager.GetObject("list_bullets_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap list_numbers_24 {
      get {
        object obj = ResourceManager.GetObject("list_numbers_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap paragraph_indent_left_24 {
      get {
        object obj = ResourceManager.GetObject("paragraph_indent_left_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap paragraph_unindent_left_24 {
      get {
        object obj = ResourceManager.GetObject("paragraph_unindent_left_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap replace_24 {
      get {
        object obj = ResourceManager.GetObject("replace_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap save_24 {
      get {
        object obj = ResourceManager.GetObject("save_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap select_all_24 {
      get {
        object obj = ResourceManager.GetObject("select_all_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap styles_48 {
      get {
        object obj = ResourceManager.GetObject("styles_48", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap table_16 {
      get {
        object obj = ResourceManager.GetObject("table_16", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap table_48 {
      get {
        object obj = ResourceManager.GetObject("table_48", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap text_align_center_24 {
      get {
        object obj = ResourceManager.GetObject("text_align_center_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap text_align_justified_24 {
      get {
        object obj = ResourceManager.GetObject("text_align_justified_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap text_align_left_24 {
      get {
        object obj = ResourceManager.GetObject("text_align_left_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap text_align_right_24 {
      get {
        object obj = ResourceManager.GetObject("text_align_right_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }

    internal static System.Drawing.Bitmap type_image_24 {
      get {
        object obj = ResourceManager.GetObject("type_image_24", resourceCulture);
        return ((System.Drawing.Bitmap)(obj));
      }
    }
  }
}
